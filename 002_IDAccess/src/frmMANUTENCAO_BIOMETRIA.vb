''' <summary>
''' Screen that compares biometric templates stored in the database with those on the device, and
''' sends, receives or deletes them on either side. Only one operation runs at a time, while the
''' communication panel is shown.
''' </summary>
Public Class frmMANUTENCAO_BIOMETRIA

#Region "Variaveis"

    Private m_funcionariosDigitais As New FuncionariosDigitais
    Private m_comunicacao As New Comunicacao
    Private m_dadosEquipamento As New Comunicacao.ConfiguracaoIdAccess
    ''' <summary>
    ''' Set by Cancel, read after every wait and by every per-row loop, and reset when an operation
    ''' ends.
    ''' </summary>
    Private m_cancelou As Boolean

    Private m_traducao As New Secullum.Traducao.Traducao

#End Region

#Region "Eventos"

    Private Sub frmMANUTENCAO_BIOMETRIA_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' The panel is visible for the whole of any operation, so the form cannot close while a
        ' device call or database loop is still running.
        If pnlCOMUNICANDO.Visible Then e.Cancel = True

    End Sub

    Private Sub frmMANUTENCAO_BIOMETRIA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Sub centraliza o painel de alerta
        modPRINCIPAL.CentralizaObjeto(pnlCOMUNICANDO, Me)

        ' Lê as informações do equipamento
        CarregarDados()

        ' Preenche o grid com informações que já estão no sistema
        AtualizaGridSistema()

        ' Traduz a tela
        m_traducao.TraduzTela(Me, Nothing, False, False)

        ' Cria uma nova instancia para o objeto com os dados de comunicação
        m_comunicacao = New Comunicacao

    End Sub

    Private Sub btnLISTAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLISTAR.Click

        ' Atualiza a grid de digitais do equipamento
        AtualizaListaDigitaisEquipamento()

    End Sub

    Private Sub btnAPAGAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAPAGAR_EQUIP.Click

        ' Verifica se a grid tem algum registro
        If dgvDIGITAIS_EQUIPAMENTO.Rows.Count = 0 Then

            ' Sai do método
            Exit Sub

        End If

        ' Instancia um retorno
        Dim retornoDelete As Comunicacao.RetornoComunicacao = Nothing

        ' Lista onde será salvo o Id dos templates selecionados para apagar
        Dim template_codigos As List(Of String) = New List(Of String)

        ' Informa ao usuário que o processo foi iniciado
        lblINFO.Text = m_traducao.TraduzPalavra("Apagando biometrias", False, False)

        ' Habilita/Desabilita os botões
        HabilitarBotoes(False)

        ' Libera a GUI
        Windows.Forms.Application.DoEvents()

        ' Verifica se o usuário selecionou todos os registros
        If dgvDIGITAIS_EQUIPAMENTO.SelectedRows.Count <> dgvDIGITAIS_EQUIPAMENTO.Rows.Count Then

            ' Preenche a lista de template codigos
            For Each linha As DataGridViewRow In dgvDIGITAIS_EQUIPAMENTO.SelectedRows
                ' Individual codes are only collected when some rows are left unselected. With
                ' every row selected, the whole device is cleared through ApagarTodasDigitais
                ' instead.
                template_codigos.Add(linha.Cells("template_codigo").Value.ToString)
            Next

            ' Realiza a exclusão
            ' Cria um delegate para poder realizar mais de um processamento por vez
            Dim d As New DelegateComunicacao(Sub() retornoDelete = m_comunicacao.ApagarDigitais(m_dadosEquipamento, template_codigos))

            ' Executa o delegate
            Dim dAsincrono As IAsyncResult = d.BeginInvoke(Sub(ar As IAsyncResult) d.EndInvoke(ar), Nothing)

            ' Aguarda concluir o delegate
            While dAsincrono.IsCompleted = False
                ' Cancelling does not end this wait, because the delegate goes on using
                ' m_comunicacao and the device on its pool thread; whatever it returns is ignored
                ' because the m_cancelou branch below is taken first. Sleep plus DoEvents keeps
                ' the Cancel button clickable while the device call runs.
                Threading.Thread.Sleep(100)
                Windows.Forms.Application.DoEvents()
            End While

        Else

            ' Realiza a exlusão
            ' Cria um delegate para poder realizar mais de um processamento por vez
            Dim d As New DelegateComunicacao(Sub() retornoDelete = m_comunicacao.ApagarTodasDigitais(m_dadosEquipamento))

            ' Executa o delegate
            Dim dAsincrono As IAsyncResult = d.BeginInvoke(Sub(ar As IAsyncResult) d.EndInvoke(ar), Nothing)

            ' Aguarda concluir o delegate
            While dAsincrono.IsCompleted = False
                Threading.Thread.Sleep(100)
                Windows.Forms.Application.DoEvents()
            End While

        End If

        ' Verifica se o processo foi cancelado
        If m_cancelou Then

            ' Reseta o status
            m_cancelou = False

        ElseIf retornoDelete.Erro Then

            ' Mostra a mensagem
            modPRINCIPAL.Mensagem(retornoDelete.MsgErro, vbCritical)

        Else

            ' Exibe os templates no painel de templates
            AtualizaListaDigitaisEquipamento()

        End If

        ' Habilita/Desabilita os botões
        HabilitarBotoes(True)

    End Sub

    Private Sub btnRECEBER_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRECEBER.Click

        ' Verifica se o usuário selecionou algum registro
        If dgvDIGITAIS_EQUIPAMENTO.SelectedRows.Count = 0 Then

            ' Sai do método
            Exit Sub

        End If

        ' Informa ao usuário que o processo foi iniciado
        lblINFO.Text = m_traducao.TraduzPalavra("Recebendo biometrias", False, False)

        ' Habilita/Desabilita botões
        HabilitarBotoes(False)

        ' Libera a gui
        Windows.Forms.Application.DoEvents()

        ' Cria uma nova copia da estrutura da DataTableListaDigitais
        Dim templateSelecionado As New DataTable
        Dim listaFuncionariosNaoCadastrados As New List(Of String)

        With templateSelecionado.Columns
            .Add("n_identificador", GetType(String))
            .Add("template_codigo", GetType(String))
            .Add("template", GetType(Byte()))
            .Add("dedo", GetType(String))
            .Add("template_qualidade", GetType(Integer))
        End With

        ' Preenche os registros que fora selecionados
        For Each row As DataGridViewRow In dgvDIGITAIS_EQUIPAMENTO.SelectedRows

            ' Verificando nome do funcionario para som um teste
            If String.IsNullOrEmpty(row.Cells("nome").Value.ToString) Then

                ' Rows with an empty nome are not received. Their identifiers are only collected
                ' for the warning shown after saving.
                listaFuncionariosNaoCadastrados.Add(row.Cells("n_identificador").Value.ToString)

            Else

                ' Popula o Data Table
                templateSelecionado.Rows.Add(row.Cells("n_identificador").Value.ToString,
                                             row.Cells("template_codigo").Value.ToString,
                                             row.Cells("template").Value,
                                             row.Cells("dedo").Value)

                ' Verifica se o usuário cancelou o processo
                If m_cancelou Then

                    ' Jumping here skips ApagarDigitaisBanco and SalvaDigital, so a cancel during
                    ' collection saves nothing to the database.
                    GoTo Finalizar

                Else

                    ' Libera a GUI
                    Windows.Forms.Application.DoEvents()

                End If

            End If

        Next

        ' Receber as digitais selecionadas
        With m_funcionariosDigitais

            ' Existing database templates for the collected rows are removed before SalvaDigital
            ' writes the received ones.
            .ApagarDigitaisBanco(templateSelecionado)

            ' Passa por cima do processo de capturar os templates de cada funcionário
            .SalvaDigital(templateSelecionado)

        End With

        ' Verifica se alguma digital não fora recebida
        If listaFuncionariosNaoCadastrados.Count > 0 And Not m_cancelou Then

            ' The warning is skipped if a cancel happened during the save, even when some
            ' identifiers were collected.
            MostrarMensagemFuncionariosNaoCadastrados(listaFuncionariosNaoCadastrados)

        End If

        ' Mostra os templates cadastrados
        AtualizaGridSistema()

Finalizar:

        ' Verifica se o usuário cancelou o processo
        If m_cancelou Then

            m_cancelou = False

        End If

        ' Habilita/Desabilita os botões
        HabilitarBotoes(True)

    End Sub

    Private Sub btnENVIAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnENVIAR.Click

        If dgvDIGITAIS_SISTEMA.SelectedRows.Count = 0 Then

            Exit Sub

        End If

        Dim templateSelecionado As New DataTable
        Dim retornoEnviar As Comunicacao.RetornoComunicacao = Nothing

        ' Inicializando DataTable com suas colunas
        With templateSelecionado.Columns
            .Add("template_codigo", GetType(String))
            ' template is carried as text (Base64 or ASCII, as built in AtualizaGridSistema). dedo
            ' arrives as a string and is converted by the Integer column.
            .Add("template", GetType(String))
            .Add("n_identificador", GetType(String))
            .Add("dedo", GetType(Integer))
            .Add("template_qualidade", GetType(Integer))
        End With

        ' Informa ao usuário que o processo foi iniciado
        lblINFO.Text = m_traducao.TraduzPalavra("Enviando biometrias", False, False)

        ' Habilita/Desabilita os botões
        HabilitarBotoes(False)

        ' Libera a GUI
        Windows.Forms.Application.DoEvents()

        ' Preenche os registros que fora selecionados
        For Each row As DataGridViewRow In dgvDIGITAIS_SISTEMA.SelectedRows

            ' Popula o Data Table
            templateSelecionado.Rows.Add(row.Cells("template_codigo").Value.ToString,
                                         row.Cells("template").Value.ToString,
                                         row.Cells("n_identificador").Value.ToString,
                                         row.Cells("dedo").Value.ToString)

        Next

        ' Cria um delegate para poder realizar mais de um processamento por vez
        Dim d As New DelegateComunicacao(Sub() retornoEnviar = m_comunicacao.EnviarDigitais(m_dadosEquipamento, templateSelecionado))

        ' Executa o delegate
        Dim dAsincrono As IAsyncResult = d.BeginInvoke(Sub(ar As IAsyncResult) d.EndInvoke(ar), Nothing)

        ' Aguarda concluir o delegate
        While dAsincrono.IsCompleted = False
            Threading.Thread.Sleep(100)
            Windows.Forms.Application.DoEvents()
        End While

        ' Verifica se o processo foi cancelado
        If m_cancelou Then

            ' Reseta o status
            m_cancelou = False

        ElseIf retornoEnviar.Erro Then

            ' Mostra a mensagem
            modPRINCIPAL.Mensagem(retornoEnviar.MsgErro, vbCritical)

        Else

            ' Exibe os templates no painel de templates cadastrados no equipamento
            AtualizaListaDigitaisEquipamento()

            ' Atualiza as informações dos templates salvos no sistema
            AtualizaGridSistema()

        End If

        ' Habilita/Desabilita os botões
        HabilitarBotoes(True)

    End Sub

    Private Sub btnMARCAR_LOCAL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMARCAR_LOCAL.Click

        For Each linha As DataGridViewRow In dgvDIGITAIS_SISTEMA.Rows

            linha.Selected = True

        Next

    End Sub

    Private Sub btnDESMARCAR_LOCAL_Click(sender As Object, e As EventArgs) Handles btnDESMARCAR_LOCAL.Click

        For Each linha As DataGridViewRow In dgvDIGITAIS_SISTEMA.Rows

            linha.Selected = False

        Next

    End Sub

    Private Sub btnDESMARCAR_EQUIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDESMARCAR_EQUIP.Click

        For Each linha As DataGridViewRow In dgvDIGITAIS_EQUIPAMENTO.Rows

            linha.Selected = False

        Next

    End Sub

    Private Sub btnMARCAR_EQUIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMARCAR_EQUIP.Click

        For Each linha As DataGridViewRow In dgvDIGITAIS_EQUIPAMENTO.Rows

            linha.Selected = True

        Next

    End Sub

    Private Sub btnAPAGAR_LOCAL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAPAGAR_LOCAL.Click

        If dgvDIGITAIS_SISTEMA.SelectedRows.Count = 0 Then Exit Sub

        ' Any answer other than Yes leaves the database unchanged.
        Select Case modPRINCIPAL.Mensagem(m_traducao.TraduzPalavra("Deseja apagar as digitais selecionadas?", False, False), vbQuestion + vbYesNo)

            Case Is <> vbYes
                Exit Sub

        End Select

        HabilitarBotoes(False)

        lblINFO.Text = m_traducao.TraduzPalavra("Apagando digitais", False, False)

        Windows.Forms.Application.DoEvents()

        For Each r As DataGridViewRow In dgvDIGITAIS_SISTEMA.SelectedRows

            ' Templates are deleted one at a time. A cancel stops after the current one, and the
            ' grid is then reloaded to show what is left.
            m_funcionariosDigitais.ExcluirDigital(CStr(r.Cells("template_codigo").Value))

            If m_cancelou Then
                Exit For
            Else
                Windows.Forms.Application.DoEvents()
            End If

        Next

        AtualizaGridSistema()

        If m_cancelou Then
            m_cancelou = False
        End If

        HabilitarBotoes(True)

    End Sub

    Private Sub btnCANCELAR_COMU_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCANCELAR_COMU.Click

        ' The flag is read after the wait loops and polled by the per-row loops. It is cleared by
        ' HabilitarBotoes(True) when the operation ends.
        m_cancelou = True

        m_funcionariosDigitais.Cancelar()

        ' Cancel stays disabled until the next operation turns it back on.
        btnCANCELAR_COMU.Enabled = False

    End Sub

    Private Sub dgvDIGITAIS_EQUIPAMENTO_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvDIGITAIS_EQUIPAMENTO.CellClick

        ' Clicking a row selects every row with the same n_identificador and deselects the rest.
        ' Deferred, because Mono's grid sets its own selection after CellClick.
        BeginInvoke(Sub() AgruparLista(dgvDIGITAIS_EQUIPAMENTO, e.RowIndex))

    End Sub

    Private Sub dgvDIGITAIS_SISTEMA_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvDIGITAIS_SISTEMA.CellClick

        BeginInvoke(Sub() AgruparLista(dgvDIGITAIS_SISTEMA, e.RowIndex))

    End Sub

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Realiza a recepção da lista de digitais do equipamento e preenche a grid
    ''' </summary>
    Private Sub AtualizaListaDigitaisEquipamento()

        ' Instancia um retorno
        Dim retornoReceber As Comunicacao.RetornoComunicacao = Nothing
        ' This is read only after the wait ends without a cancel. On error or cancel the equipment
        ' grid keeps its previous contents.
        Dim listaDigitais As DataTableListaDigitais = Nothing

        ' Informa ao usuário que o processo foi iniciado
        lblINFO.Text = m_traducao.TraduzPalavra("Listando biometrias", False, False)

        ' Habilita/Desabilita os botões
        HabilitarBotoes(False)

        ' Libera a GUI
        Windows.Forms.Application.DoEvents()

        ' Recebe as digitais
        ' Cria um delegate para poder realizar mais de um processamento por vez
        Dim d As New DelegateComunicacao(Sub() retornoReceber = m_comunicacao.ReceberListaDigitais(m_dadosEquipamento, listaDigitais))

        ' Executa o delegate
        Dim dAsincrono As IAsyncResult = d.BeginInvoke(Sub(ar As IAsyncResult) d.EndInvoke(ar), Nothing)

        ' Aguarda concluir o delegate
        While dAsincrono.IsCompleted = False
            Threading.Thread.Sleep(100)
            Windows.Forms.Application.DoEvents()
        End While

        ' Verifica se o processo foi cancelado
        If m_cancelou Then

            ' Reseta o status
            m_cancelou = False

        ElseIf retornoReceber.Erro Then

            ' Mostra a mensagem
            modPRINCIPAL.Mensagem(retornoReceber.MsgErro, vbCritical)

        Else

            ' Exibe os templates no painel de templates cadastrados no equipamento
            PreencheTabelaEquipamento(listaDigitais)

        End If

        ' Habilita/Desabilita os botões
        HabilitarBotoes(True)

    End Sub

    ''' <summary>
    ''' Mostra o ping dos funcionários faltantes no equipamento
    ''' </summary>
    ''' <param name="listaFuncionariosNaoCadastrados"></param>
    Private Sub MostrarMensagemFuncionariosNaoCadastrados(ByVal listaFuncionariosNaoCadastrados As List(Of String))

        Dim sb As New System.Text.StringBuilder

        ' A mensagem se refere aos funcionários que estão cadastrados no equipamento mas não no sistema.

        ' Entre outros informa que suas digitais não foram recebidas

        sb.AppendFormat("Não foi possível encontrar no banco de dados o{0} funcionário{0} cadastrado{0} com o{0} seguinte{0} Nº Identificador:",
                        If(listaFuncionariosNaoCadastrados.Count = 1, "", "s"))

        sb.AppendLine()
        sb.AppendLine()

        For i = 0 To listaFuncionariosNaoCadastrados.Count - 1

            ' At most 10 identifiers are listed. With 15 missing, the first 10 appear, followed by
            ' "Entre outros...".
            If i >= 10 Then

                sb.AppendLine("Entre outros...")

                Exit For

            End If

            sb.AppendLine(listaFuncionariosNaoCadastrados(i))

        Next

        sb.AppendLine()
        sb.AppendLine(m_traducao.TraduzPalavra("Portanto, suas biometrias não foram recebidas.", False, False))

        modPRINCIPAL.Mensagem(sb.ToString, vbExclamation)

    End Sub

    ''' <summary>
    ''' Reloads the system grid with templates of the current modPRINCIPAL.TipoBiometria only.
    ''' Employees flagged invisivel are excluded, and rows are ordered by nome, then dedo.
    ''' </summary>
    Private Sub AtualizaGridSistema()

        ' Carrega os templates recebidos
        Dim banco As Secullum.DBA.IDBConnection = New BancoDeDados().RetornaConexao()
        Dim tmpCarga As DataTable

        ' Cria a query
        Dim Query As String

        ' Selecionando campos da query
        Query = "SELECT fd.funcionario_id" &
                ", f.n_pis" &
                ", f.n_identificador" &
                ", fd.template_codigo" &
                ", fd.template as temp" &
                ", f.nome" &
                ", fd.dedo"

        ' Adicionando Restrição da query
        Query &= " FROM funcionarios_digitais fd" &
                " INNER JOIN funcionarios f ON f.id = fd.funcionario_id " &
                String.Format("WHERE fd.tipo_biometria = {0} AND f.invisivel = {1} ORDER BY f.nome, fd.dedo",
                              modPRINCIPAL.TipoBiometria,
                              banco.BooleanSQL(False))

        ' convertendo Query para tabela
        tmpCarga = banco.RetornaTabela(Query, 0)

        'Adiciona a coluna do template
        tmpCarga.Columns.Add("template", GetType(String))
        tmpCarga.Columns.Add("dedoLetra", GetType(String))

        ' Cria um novo distinct das lista dos funcionários selecionado para o processo atual
        For Each linha As DataRow In tmpCarga.Rows
            ' Preeche a coluna
            Dim template() As Byte = CType(linha.Item("temp"), Byte())

            ' This text form is what Enviar later sends. IdFace templates become Base64, and other
            ' models read the bytes as ASCII text.
            linha.Item("template") = If(modPRINCIPAL.Modelo = Comunicacao.TipoModelo.IdFace, System.Convert.ToBase64String(template), System.Text.Encoding.ASCII.GetString(template))
            Dim valorDedo = CInt(linha.Item("dedo"))

            ' Finger number to display letter: 10 shows the translated "Face", otherwise Chr(64 +
            ' n), so 1 gives "A" and 3 gives "C".
            linha.Item("dedoLetra") = If(valorDedo = 10, m_traducao.TraduzPalavra("Face", False, False), CStr(Chr(64 + valorDedo)))
        Next

        ' Remove a coluna que voltou do SELECT não serve aqui
        tmpCarga.Columns.Remove("temp")

        ' Carrega gridTemplates que armazena a lista de tempates cadastrados no Banco de dados
        dgvDIGITAIS_SISTEMA.DataSource = tmpCarga

        ' campos que serão ocultados da tela
        dgvDIGITAIS_SISTEMA.Columns("template").Visible = False
        ' These columns stay hidden but remain in the grid, because Enviar and Apagar read
        ' template_codigo, template and dedo from the row cells.
        dgvDIGITAIS_SISTEMA.Columns("template_codigo").Visible = False
        dgvDIGITAIS_SISTEMA.Columns("funcionario_id").Visible = False
        dgvDIGITAIS_SISTEMA.Columns("n_pis").Visible = False
        dgvDIGITAIS_SISTEMA.Columns("dedo").Visible = False

        ' Formatando a exibição do grid
        dgvDIGITAIS_SISTEMA.Columns("n_identificador").HeaderText = m_traducao.TraduzPalavra("Nº Identificador", False, False)
        dgvDIGITAIS_SISTEMA.Columns("n_identificador").Width = 120
        dgvDIGITAIS_SISTEMA.Columns("nome").HeaderText = m_traducao.TraduzPalavra("Nome", False, False)
        dgvDIGITAIS_SISTEMA.Columns("nome").Width = 270
        dgvDIGITAIS_SISTEMA.Columns("dedoLetra").HeaderText = m_traducao.TraduzPalavra("Dedo", False, False)

        ' Preenche o total de templates
        lblT_LOCAL.Text = tmpCarga.Rows.Count.ToString

    End Sub

    Private Sub PreencheTabelaEquipamento(ByRef lista As DataTableListaDigitais)

        ' With no list, the grid and lblT_EQUIP keep what they showed before.
        If lista Is Nothing Then Exit Sub

        ' Ordena por nome
        lista.DefaultView.Sort = ("nome" & " asc")
        ' Rows appear in DefaultView order (by nome), not in lista.Rows order.

        'Adiciona a coluna do template
        lista.Columns.Add("dedoLetra", GetType(String))

        ' Cria um novo distinct das lista dos funcionários selecionado para o processo atual
        For Each linha As DataRow In lista.Rows
            ' Preeche a coluna
            Dim valorDedo = CInt(linha.Item("dedo"))
            ' Same rule as the system grid: 10 is "Face", 1 is "A", 2 is "B", and so on.
            linha.Item("dedoLetra") = If(valorDedo = 10, m_traducao.TraduzPalavra("Face", False, False), CStr(Chr(64 + valorDedo)))
        Next

        ' Mono's grid shows no column added after binding, so the list is bound once dedoLetra is filled.
        dgvDIGITAIS_EQUIPAMENTO.DataSource = lista

        ' campos que serão ocultados da tela
        dgvDIGITAIS_EQUIPAMENTO.Columns("funcionario_id").Visible = False
        ' Each of these columns must exist in the list. Columns(name) returns Nothing for a
        ' missing one, and setting Visible on it throws.
        dgvDIGITAIS_EQUIPAMENTO.Columns("tipo_biometria").Visible = False
        dgvDIGITAIS_EQUIPAMENTO.Columns("estado").Visible = False
        dgvDIGITAIS_EQUIPAMENTO.Columns("master").Visible = False
        dgvDIGITAIS_EQUIPAMENTO.Columns("template").Visible = False
        dgvDIGITAIS_EQUIPAMENTO.Columns("template_codigo").Visible = False
        dgvDIGITAIS_EQUIPAMENTO.Columns("pis").Visible = False
        dgvDIGITAIS_EQUIPAMENTO.Columns("dedo").Visible = False

        ' Formatando a exibicao do dgvDISPLAY_TEMPLATES
        dgvDIGITAIS_EQUIPAMENTO.Columns("n_identificador").HeaderText = m_traducao.TraduzPalavra("Nº Identificador", False, False)
        dgvDIGITAIS_EQUIPAMENTO.Columns("n_identificador").Width = 120
        dgvDIGITAIS_EQUIPAMENTO.Columns("nome").HeaderText = m_traducao.TraduzPalavra("Nome", False, False)
        dgvDIGITAIS_EQUIPAMENTO.Columns("nome").Width = 270
        dgvDIGITAIS_EQUIPAMENTO.Columns("dedoLetra").HeaderText = m_traducao.TraduzPalavra("Dedo", False, False)

        ' Preenche o total de templates
        lblT_EQUIP.Text = lista.Rows.Count.ToString

    End Sub

    ''' <summary>
    ''' Enabling also clears m_cancelou and hides the panel, which lets the form close again.
    ''' Disabling re-enables Cancel, which a previous cancel left disabled.
    ''' </summary>
    Private Sub HabilitarBotoes(ByVal habilitar As Boolean)

        btnAPAGAR_LOCAL.Enabled = habilitar
        btnENVIAR.Enabled = habilitar
        btnAPAGAR_EQUIP.Enabled = habilitar
        btnLISTAR.Enabled = habilitar
        btnRECEBER.Enabled = habilitar

        If habilitar Then

            m_cancelou = False
            pnlCOMUNICANDO.Visible = False

        Else

            btnCANCELAR_COMU.Enabled = True
            pnlCOMUNICANDO.Visible = True

        End If

        btnMARCAR_LOCAL.Enabled = habilitar
        btnDESMARCAR_LOCAL.Enabled = habilitar
        btnMARCAR_EQUIP.Enabled = habilitar
        btnDESMARCAR_EQUIP.Enabled = habilitar

    End Sub

    ''' <summary>
    ''' Carrega os dados de configuração do equipamento a partir do arquivo de configurações
    ''' </summary>
    Private Sub CarregarDados()

        ' The configuration file is read line by line in this fixed order: Ip, Porta,
        ' MascaraSubRede, Gateway, Usuario, Senha. A missing file leaves m_dadosEquipamento at its
        ' defaults with no message. A non-numeric Porta line throws and is reported below.
        Try

            Dim path As String = modPRINCIPAL.RetornaCaminhoArquivoConfigs()

            If System.IO.File.Exists(path) Then

                Using stream = New System.IO.StreamReader(path, System.Text.Encoding.Default)

                    m_dadosEquipamento.Ip = stream.ReadLine()
                    m_dadosEquipamento.Porta = CInt(stream.ReadLine())
                    m_dadosEquipamento.MascaraSubRede = stream.ReadLine
                    m_dadosEquipamento.Gateway = stream.ReadLine
                    m_dadosEquipamento.Usuario = stream.ReadLine
                    m_dadosEquipamento.Senha = stream.ReadLine

                    stream.Close()

                End Using

            End If

        Catch ex As Exception

            modPRINCIPAL.Mensagem(m_traducao.TraduzPalavra("Falha ao carregar dados de configuração", False, False), vbCritical)
            modPRINCIPAL.GravaErro(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Seleciona automaticamente os itens com o mesmo n_identificador que o item informado que foi clicado
    ''' </summary>
    ''' <param name="grade">Grid que será realizada a pesquisa</param>
    ''' <param name="linha">Linha que está o registro escolhido</param>
    Private Sub AgruparLista(ByRef grade As DataGridView, linha As Integer)

        ' Verifica se a linha selecionada se incontra valida
        If linha < 0 Or linha >= grade.Rows.Count Then Exit Sub

        ' Marca as linhas
        Dim idFuncionario As Object

        With grade

            If .Rows.Count = 0 Then Exit Sub

            ' Pega o id do funcionário selecionado
            idFuncionario = .Rows(linha).Cells("n_identificador").Value

            ' An empty identifier leaves the selection as it was, so rows without an identifier
            ' are not grouped with each other.
            If idFuncionario.ToString.Length = 0 Then Exit Sub

            ' Seleciona as digitais com o mesmo funcionario_id
            Dim indice As Integer

            For indice = 0 To .Rows.Count - 1

                ' Equals compares the boxed cell values, so matches require both the same type and
                ' the same value. A DBNull cell throws on .Value here only if it is Nothing.
                If .Rows(indice).Cells("n_identificador").Value.Equals(idFuncionario) Then

                    .Rows(indice).Selected = True

                Else

                    .Rows(indice).Selected = False

                End If

            Next

        End With

    End Sub

#End Region

#Region "Delegates"

    ''' <summary>
    ''' Device calls run through BeginInvoke on a pool thread. The callback calls EndInvoke so the
    ''' call completes; an exception there is not seen by the waiting loop.
    ''' </summary>
    Private Delegate Sub DelegateComunicacao()

#End Region

End Class
