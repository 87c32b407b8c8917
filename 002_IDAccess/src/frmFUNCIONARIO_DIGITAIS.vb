' Manages one employee's stored fingerprint templates. It loads the employee and the grid from the
' database, captures three images through Comunicacao, keeps the best-quality template and saves
' it through FuncionariosDigitais once the device's merge check succeeds. It also sends, receives
' or deletes the employee's templates on the device by running the call on a pool thread while the
' UI thread polls and pumps messages. The capture table, best-template fields, m_digitalID and
' m_dedo are shared between the capture, save and grid handlers. CarregarDados must run before any
' device call because it fills the equipment settings those calls take.
Imports System.Threading
Imports System.Text
Imports System.IO

Public Class frmFUNCIONARIO_DIGITAIS
    'Funcionario
    Private m_digitalID As Integer
    ''' <summary>
    ''' A finger letter, turned back into a number in SalvarDigital by Asc minus 64, so 'A' is 1 and
    ''' 'C' is 3.
    ''' </summary>
    Private m_dedo As Char

    'Comunicação com módulo
    Private m_Comunicacao As Comunicacao
    ''' <summary>
    ''' Filled by CarregarDados from the config file; if the file is absent it keeps its previous
    ''' value.
    ''' </summary>
    Private m_dadosEquipamento As Comunicacao.ConfiguracaoIdAccess
    ''' <summary>
    ''' When set, it takes priority over m_identificador in RetornarNumeroIdentificador and
    ''' RetornarIdFuncionario.
    ''' </summary>
    Private m_pis As String
    Private m_identificador As String


    'Captura da digital
    Private m_listaDigitais As DataTable = New DataTable
    ''' <summary>
    ''' Holds the template of the highest-quality capture so far; the comparison is strict, so on a
    ''' tie the earlier capture stays.
    ''' </summary>
    Private m_templateFinal As Byte()
    Private m_melhorQualidade As Integer

    'Tradução
    Private m_traducao As Secullum.Traducao.Traducao = New Secullum.Traducao.Traducao()

    'Declaração de constantes
    Const TIMEOUT_CAPTURA As Integer = 10
    ''' <summary>
    ''' Captures below this are rejected: quality 49 is refused, 50 is accepted.
    ''' </summary>
    Const QUALIDADE_MINIMA As Integer = 50

    ''' <summary>
    ''' Set by the cancel button and read, then reset, after each device wait loop.
    ''' </summary>
    Private m_cancelou As Boolean

    ''' <summary>
    ''' Shared instance, needed so Cancelar reaches the same object; the save and delete handlers
    ''' create their own instances.
    ''' </summary>
    Private m_funcionariosDigitais As FuncionariosDigitais = New FuncionariosDigitais

    'Delegate de comunicação e invoke/begininvoke
    Private Delegate Sub DelegateComunicacao()

    ''' <summary>
    ''' Puts the form in inclusion mode before the capture panel opens.
    ''' </summary>
    Private Sub btnINCLUIR_Click(sender As Object, e As EventArgs) Handles btnINCLUIR.Click
        m_digitalID = 0
        m_dedo = RetornarNomeDedo()
        LimparDigitais()
        IniciarCaptura()
    End Sub


    Private Sub cmdCAPTURAR_Click(sender As Object, e As EventArgs) Handles cmdCAPTURAR.Click

        ' The device accepts at most three captures per fingerprint, matching the three rows
        ' CompararTemplates reads.
        If m_listaDigitais.Rows.Count >= 3 Then

            Mensagem(m_traducao.TraduzPalavra("Não é possível incluir biometrias, pois o limite máximo permitido pelo equipamento foi atingido.", False, False), MsgBoxStyle.Exclamation)

            Exit Sub
        End If

        cmdCAPTURAR.Enabled = False
        ' Invoke from the UI thread runs FazerCaptura synchronously, so the button stays disabled
        ' for the whole capture; it is re-enabled only while Tag is Nothing.
        Me.Invoke(Sub() FazerCaptura())

        If cmdCAPTURAR.Tag Is Nothing Then
            cmdCAPTURAR.Enabled = True
        End If

    End Sub

    Private Sub btnAPAGAR_ULTIMA_Click(sender As Object, e As EventArgs) Handles btnAPAGAR_ULTIMA.Click

        If m_listaDigitais.Rows.Count = 0 Then
            Exit Sub
        End If

        m_listaDigitais.Rows.RemoveAt(m_listaDigitais.Rows.Count - 1)

        ' The best template is sought again among the captures left, so a removed one is not saved.
        m_melhorQualidade = 0
        m_templateFinal = Nothing
        For Each captura As DataRow In m_listaDigitais.Rows
            If m_melhorQualidade < CInt(captura("qualidade")) Then
                m_melhorQualidade = CInt(captura("qualidade"))
                m_templateFinal = CType(captura("template"), Byte())
            End If
        Next

        ' Each capture adds a label and then a picture, so after the removal Count*2 is the
        ' removed label's index; the second call at the same index takes the picture. With 3
        ' captures reduced to 2, indices 4 and 4 remove controls 4 and 5.
        pnlDIG_CAPS.Controls.RemoveAt(m_listaDigitais.Rows.Count * 2)
        pnlDIG_CAPS.Controls.RemoveAt(m_listaDigitais.Rows.Count * 2)

        If m_listaDigitais.Rows.Count = 0 Then
            imgDIG_PRINC.Image = Nothing
        Else
            ' Shows the image of the last capture still kept.
            imgDIG_PRINC.Image = m_listaDigitais.Rows.Item(m_listaDigitais.Rows.Count - 1).Item("imagem")
        End If

        pnlDIG_CAPS.Refresh()
    End Sub

    Private Sub btnAPAGAR_TODAS_Click(sender As Object, e As EventArgs) Handles btnAPAGAR_TODAS.Click
        ' Resets the best template first, so nothing from the cleared captures can be saved.
        LimparDigitais()
        pnlDIG_CAPS.Refresh()
        pnlDIG_CAPS.Controls.Clear()
        m_listaDigitais.Clear()
    End Sub

    Private Sub cmdCAP_FECHAR_Click(sender As Object, e As EventArgs) Handles cmdCAP_FECHAR.Click
        pnlCAPTURA.Visible = False

        ' Closing discards the captures without saving them.
        imgDIG_PRINC.Image = Nothing
        pnlDIG_CAPS.Refresh()
        pnlDIG_CAPS.Controls.Clear()
        m_listaDigitais.Clear()

    End Sub

    Private Sub dgvGRADE_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvGRADE.CellDoubleClick
        CarregarDadosDigital()
    End Sub


    Private Sub btnFECHAR_Click(sender As Object, e As EventArgs) Handles btnFECHAR.Click
        Me.Close()
    End Sub

    Private Sub btnEXCLUIR_Click(sender As Object, e As EventArgs) Handles btnEXCLUIR.Click
        If dgvGRADE.Rows.Count = 0 Then
            Exit Sub
        End If

        CentralizaObjeto(pnlEXCLUIR, Me)

        ' The delete panel always opens with "last" selected.
        optEXC_ULTIMO.Checked = True
        pnlEXCLUIR.Visible = True

    End Sub

    Private Sub btnEXC_FECHAR_Click(sender As Object, e As EventArgs) Handles btnEXC_FECHAR.Click
        pnlEXCLUIR.Visible = False
    End Sub

    Private Sub btnEXC_OK_Click(sender As Object, e As EventArgs) Handles btnEXC_OK.Click
        Dim funcionariosDigitais = New FuncionariosDigitais
        Dim idFuncionario As Integer = RetornarIdFuncionario()

        If optEXC_ULTIMO.Checked Then

            ' The grid is ordered by dedo, so the last row is the highest finger number.
            Dim templateCodigo As String = CType(dgvGRADE.Rows(dgvGRADE.Rows.Count - 1).Cells("template_codigo").Value, String)
            funcionariosDigitais.ExcluirDigital(templateCodigo)

        Else

            ' The ID comes from the PIS lookup when a PIS exists, otherwise from FuncionarioIDBio.
            funcionariosDigitais.ExcluirTodasDigitais(CStr(idFuncionario))

        End If

        pnlEXCLUIR.Visible = False
        AtualizarGrade()
    End Sub


    Private Sub cmdCAP_OK_Click(sender As Object, e As EventArgs) Handles cmdCAP_OK.Click

        ' Exactly three captures are needed because CompararTemplates reads rows 0, 1 and 2
        ' directly.
        If m_listaDigitais.Rows.Count < 3 Then
            Mensagem(m_traducao.TraduzPalavra("É necessário capturar 3 imagens para o cadastro.", False, False), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        'Juntas todos os templates das telas de captura
        If CompararTemplates() Then

            SalvarDigital(m_templateFinal)
            pnlCAPTURA.Visible = False

        End If

        ' Runs whether or not the save happened, leaving the form ready for a fresh capture.
        pnlDIG_CAPS.Refresh()
        pnlDIG_CAPS.Controls.Clear()
        m_listaDigitais.Clear()

        LimparDigitais()

        m_templateFinal = Nothing
        m_melhorQualidade = 0

    End Sub

    Private Sub frmFUNCIONARIO_DIGITAIS_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Se o modelo for IDFace, apenas a exclusão de biometrias é permitida. 
        If (Modelo = Comunicacao.TipoModelo.IdFace) Then
            btnINCLUIR.Enabled = False
            btnALTERAR.Enabled = False
            dgvGRADE.Enabled = False
        End If

        ' Fills m_pis and m_identificador, which the template code and ID lookups later depend on.
        CarregarFuncionario()
        AtualizarGrade()

    End Sub

    Private Sub btnALTERAR_Click(sender As Object, e As EventArgs) Handles btnALTERAR.Click
        If dgvGRADE.CurrentRow Is Nothing Then
            Exit Sub
        End If

        CarregarDadosDigital()
    End Sub

    Private Sub pnlDIG_CAPS_Scroll(sender As Object, e As ScrollEventArgs) Handles pnlDIG_CAPS.Scroll
        pnlDIG_CAPS.Refresh()
    End Sub


    Private Sub btnCANCELAR_COMU_Click(sender As Object, e As EventArgs) Handles btnCANCELAR_COMU.Click
        ' The flag drops the result of the call, which the wait loop still lets end first.
        m_cancelou = True
        m_funcionariosDigitais.Cancelar()
        btnCANCELAR_COMU.Enabled = False
    End Sub

    Private Sub btnCOM_FECHAR_Click(sender As Object, e As EventArgs) Handles btnCOM_FECHAR.Click
        pnlCOMUNICAR.Visible = False
    End Sub

    Private Sub btnCOM_ABRIR_Click(sender As Object, e As EventArgs) Handles btnCOM_ABRIR.Click
        CentralizaObjeto(pnlCOMUNICAR, Me)
        pnlCOMUNICAR.Visible = True
        optCOM_ATUALIZAR.Checked = True
    End Sub

    Private Sub btnCOM_OK_Click(sender As Object, e As EventArgs) Handles btnCOM_OK.Click

        pnlCOMUNICAR.Visible = False
        ' The "communicating" panel is only positioned here; HabilitarBotoes(False) makes it
        ' visible.
        CentralizaObjeto(pnlCOMUNICANDO, Me)

        ' Reloads the device settings on every run so edits to the config file are used.
        CarregarDados()

        If m_Comunicacao Is Nothing Then
            m_Comunicacao = New Comunicacao()
        End If


        If optCOM_ATUALIZAR.Checked Then
            AtualizaDigitaisPessoa()
        ElseIf optCOM_EXCLUIR.Checked Then
            ApagaDigitaisPessoa()
        ElseIf optCOM_RECEBER.Checked Then
            ' The identifier follows the same PIS-first rule used for template codes.
            Dim nIdentificador As String = RetornarNumeroIdentificador()
            RecebeDigitaisPessoa(nIdentificador)
        End If

    End Sub


    Private Sub IniciarCaptura()

        CentralizaObjeto(pnlCAPTURA, Me)

        ' When altering an existing fingerprint, any leftover best-template state is reset before
        ' capturing.
        If m_digitalID <> 0 Then
            LimparDigitais()
        End If

        pnlCAPTURA.Visible = True
        pnlCAPTURA.BringToFront()

    End Sub

    Private Sub LimparDigitais()
        imgDIG_PRINC.Image = Nothing
        ' No capture is kept as the best one, so a capture deleted or left behind is not saved.
        m_templateFinal = Nothing
        m_melhorQualidade = 0

        ' Clearing Tag lets cmdCAPTURAR_Click re-enable the button after each capture.
        cmdCAPTURAR.Enabled = True
        cmdCAPTURAR.Tag = Nothing
    End Sub

    ''' <summary>
    ''' Flow: load settings, show the warning panel, block on CapturarDigital, reject on error or
    ''' low quality, then store the capture, update the best template and add its thumbnail.
    ''' </summary>
    Private Sub FazerCaptura()

        Dim newImagem As Bitmap = Nothing

        CarregarDados()

        If IsNothing(m_Comunicacao) Then
            m_Comunicacao = New Comunicacao()
        End If

        'Montando datatable biometrias
        If m_listaDigitais.Columns.Count = 0 Then
            m_listaDigitais.Columns.Add("template", GetType(Byte()))
            m_listaDigitais.Columns.Add("imagem", GetType(Bitmap))
            m_listaDigitais.Columns.Add("qualidade", GetType(Integer))
        End If

        Application.DoEvents()

        'Avisar que pode capturar digital
        CentralizaObjeto(pnlAVISO, pnlCAPTURA)
        pnlAVISO.Visible = True
        pnlAVISO.BringToFront()
        ' Refresh paints the warning before the blocking device call holds the UI thread.
        pnlAVISO.Refresh()


        'Chamando método para capturar imagem e template
        Dim resultadoTemplate As Comunicacao.ResultadoTemplate = Nothing
        ' The call fills resultadoTemplate and newImagem through ByRef arguments; both are only
        ' valid when Erro is false.
        Dim resultado As Comunicacao.RetornoComunicacao = m_Comunicacao.CapturarDigital(m_dadosEquipamento, resultadoTemplate, newImagem)

        If resultado.Erro Then
            Mensagem(resultado.MsgErro, MsgBoxStyle.Critical)
            pnlAVISO.Visible = False
            Exit Sub
        End If

        If resultadoTemplate.Qualidade < QUALIDADE_MINIMA Then
            Mensagem(m_traducao.TraduzPalavra("A imagem capturada não é de boa qualidade. Por favor, tente posicionar o dedo no centro do scanner.", False, False), MsgBoxStyle.Exclamation)
            pnlAVISO.Visible = False
            Exit Sub
        End If

        ' The device returns the template as Base64 text; it is stored and saved as bytes.
        Dim template As Byte() = Convert.FromBase64String(resultadoTemplate.Template)

        m_listaDigitais.Rows.Add(New Object() {template, newImagem, resultadoTemplate.Qualidade})

        'Atribuindo o template com a maior qualidade à variavel m_templateFinal
        If m_melhorQualidade < resultadoTemplate.Qualidade Then
            m_melhorQualidade = resultadoTemplate.Qualidade
            m_templateFinal = template
        End If

        ' Called after Rows.Add because the thumbnail's position and caption come from the new row
        ' count.
        ListarDigitais(newImagem)

        imgDIG_PRINC.Image = newImagem

        pnlAVISO.Visible = False
        pnlDIG_CAPS.Refresh()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Sends the three captured templates to the device; only its error flag decides whether the
    ''' save goes ahead.
    ''' </summary>
    Private Function CompararTemplates() As Boolean

        Dim listaTemplates As List(Of Byte()) = New List(Of Byte())

        listaTemplates.Add(m_listaDigitais(0)(0))
        listaTemplates.Add(m_listaDigitais(1)(0))
        listaTemplates.Add(m_listaDigitais(2)(0))

        Dim retorno As Comunicacao.RetornoComunicacao = m_Comunicacao.MergeTemplate(m_dadosEquipamento, listaTemplates)

        If retorno.Erro Then
            Mensagem(retorno.MsgErro, MsgBoxStyle.Critical)
            Return False
        Else
            Return True
        End If

    End Function

    Private Sub CarregarFuncionario()
        Dim bd = New BancoDeDados
        Dim dt As DataTable

        ' Expects the query to return the employee's row, since every read below uses Rows(0).
        dt = bd.RetornaTabela(String.Format("select nome, n_pis, n_identificador from funcionarios where id = {0}", FuncionarioIDBio))

        ' A null PIS leaves m_pis as Nothing, which lets the identifier fallback apply.
        If Not IsDBNull(dt.Rows(0).Item("n_pis")) Then
            m_pis = dt.Rows(0).Item("n_pis").ToString
        End If

        If Not IsDBNull(dt.Rows(0).Item("n_identificador")) Then
            m_identificador = dt.Rows(0).Item("n_identificador").ToString
        End If

        lblNOME.Text = dt.Rows(0).Item("nome").ToString
        dt.Dispose()
    End Sub

    Private Sub SalvarDigital(template As Byte())
        Dim funcionariosDigitais = New FuncionariosDigitais()
        Dim digitalNova As FuncionariosDigitais.stDigital = New FuncionariosDigitais.stDigital


        ' The next number is the last stored one plus one: if the last is 2, the new fingerprint
        ' gets 3, Dedo 3 and code "<identifier> - 3".
        Dim ultimaDigital As Integer = funcionariosDigitais.RetornarUltimaDigital(FuncionarioIDBio) + 1
        Dim templateCodigo As String = RetornarNumeroIdentificador() + " - " + CStr(ultimaDigital)

        digitalNova.Master = False
        digitalNova.Dedo = CType(ultimaDigital, FuncionariosDigitais.TiposDeDedos)
        digitalNova.FuncionarioID = FuncionarioIDBio
        digitalNova.Template = template
        digitalNova.TemplateCodigo = templateCodigo
        digitalNova.Qualidade = m_melhorQualidade

        Dim resultado As FuncionariosDigitais.ResultadoGravacaoDigital = Nothing

        If m_digitalID = 0 Then
            resultado = funcionariosDigitais.IncluirDigital(digitalNova)
        Else
            ' When altering, the finger comes from the letter instead: 'C' gives 67 - 64 = 3, so
            ' the code and finger slot stay those of the row being replaced.
            Dim dedo As Integer = Asc(m_dedo) - 64

            digitalNova.TemplateCodigo = RetornarNumeroIdentificador() + " - " + dedo.ToString()
            digitalNova.Dedo = CType(dedo, FuncionariosDigitais.TiposDeDedos)

            resultado = funcionariosDigitais.AlterarDigital(m_digitalID, digitalNova)
        End If

        ' Only these three outcomes show a message; every outcome refreshes the grid.
        Select Case resultado
            Case FuncionariosDigitais.ResultadoGravacaoDigital.DigitalJaExiste
                Mensagem(m_traducao.TraduzPalavra("Digital já existe.", False, False), MsgBoxStyle.Exclamation)
            Case FuncionariosDigitais.ResultadoGravacaoDigital.RegistroNaoEncontrado
                Mensagem(m_traducao.TraduzPalavra("Registro não encontrado.", False, False), MsgBoxStyle.Exclamation)
            Case FuncionariosDigitais.ResultadoGravacaoDigital.TemplateCodigoCaracsInvalidos
                Mensagem(m_traducao.TraduzPalavra("Código do Template contém caracteres inválidos.", False, False), MsgBoxStyle.Exclamation)
        End Select

        AtualizarGrade()

    End Sub

    ''' <summary>
    ''' Shows only the current employee's templates of the current TipoBiometria, ordered by finger
    ''' number.
    ''' </summary>
    Private Sub AtualizarGrade()

        Dim bd = New BancoDeDados
        Dim sSQL As New StringBuilder

        'Pegando dados da grade
        sSQL.Append("SELECT ID, template_codigo, dedo, template_qualidade ")
        sSQL.Append("FROM funcionarios_digitais ")
        sSQL.Append("WHERE funcionario_id = ")
        sSQL.Append(FuncionarioIDBio)
        sSQL.Append(" AND tipo_biometria = ")
        sSQL.Append(TipoBiometria)
        sSQL.Append(" ORDER BY dedo")

        Dim dt As DataTable = bd.RetornaTabela(sSQL.ToString())

        With dt

            'Adicionar coluna com nome do dedo na tabela de digitais
            .Columns.Add("dedo_nome", GetType(String))

            'Configurando o nome do Dedo ('A', 'B' ...)
            For i As Integer = 0 To (.Rows.Count) - 1
                ' Finger 10 is labelled "Face"; the others become letters, 1 as 'A' and 3 as 'C',
                ' which CarregarDadosDigital reads back into m_dedo.
                .Rows(i)("dedo_nome") = If(CInt(.Rows(i)("dedo")) = 10, m_traducao.TraduzPalavra("Face", False, False), CStr(Chr(CInt(.Rows(i)("dedo")) + 64)))
            Next

        End With

        With dgvGRADE

            'Carregar grade
            .Columns.Clear()
            .DataSource = dt

            'Configurar grade
            .Columns(0).Visible = False
            .Columns(1).Visible = False
            .Columns(2).Visible = False

            .Columns(3).HeaderText = "Qualidade"
            .Columns(3).Visible = True
            .Columns(3).DisplayIndex = 1

            .Columns(4).HeaderText = "Dedo"
            .Columns(4).Visible = True
            .Columns(4).DisplayIndex = 0

        End With

        If dgvGRADE.Rows.Count > 0 Then
            dgvGRADE.Select()
        End If

    End Sub

    ''' <summary>
    ''' Each capture takes a 140-pixel band (130 plus a 10 gap); for the second capture the label
    ''' sits at y 146 and the picture at y 162.
    ''' </summary>
    Private Sub ListarDigitais(imagem As Bitmap)

        'Criar label
        Dim newLabel As Label = New Label
        newLabel.AutoSize = True
        newLabel.Location = New Point(8, 6 + (130 + 10) * (m_listaDigitais.Rows.Count - 1))
        newLabel.Text = "Biometria " & m_listaDigitais.Rows.Count
        pnlDIG_CAPS.Controls.Add(newLabel)

        'Criar imagem
        Dim newPicture As PictureBox = New PictureBox
        newPicture.BorderStyle = BorderStyle.FixedSingle
        newPicture.Size = New Size(87, 100)
        newPicture.SizeMode = PictureBoxSizeMode.Zoom
        newPicture.Location = New Point(11, 22 + (130 + 10) * (m_listaDigitais.Rows.Count - 1))
        newPicture.Image = imagem
        newPicture.Name = "PictureBoxDig" & m_listaDigitais.Rows.Count
        pnlDIG_CAPS.Controls.Add(newPicture)

    End Sub

    Private Function RetornarNomeDedo() As Char

        ' The letter follows the number of grid rows: 2 rows give 66, 'B'. In inclusion mode
        ' m_digitalID is 0, so SalvarDigital does not use this letter.
        Dim nomeDedo As Char = Convert.ToChar(dgvGRADE.Rows.Count + 64)

        Return nomeDedo

    End Function

    ''' <summary>
    ''' Reads six lines in fixed order: IP, port, subnet mask, gateway, user and password. A port
    ''' that is not numeric throws, which is reported and logged rather than raised.
    ''' </summary>
    Private Sub CarregarDados()

        Try
            Dim pathFileConfig As String

            pathFileConfig = RetornaCaminhoArquivoConfigs()

            If File.Exists(pathFileConfig) Then

                Using sr As StreamReader = New StreamReader(pathFileConfig, System.Text.Encoding.Default)
                    m_dadosEquipamento = New Comunicacao.ConfiguracaoIdAccess

                    m_dadosEquipamento.Ip = sr.ReadLine()
                    m_dadosEquipamento.Porta = CType(sr.ReadLine(), Integer)
                    m_dadosEquipamento.MascaraSubRede = sr.ReadLine
                    m_dadosEquipamento.Gateway = sr.ReadLine
                    m_dadosEquipamento.Usuario = sr.ReadLine()
                    m_dadosEquipamento.Senha = sr.ReadLine()
                End Using

            End If

        Catch ex As Exception
            Mensagem(m_traducao.TraduzPalavra("Falha ao carregar dados de configuração", False, False), MsgBoxStyle.Critical)
            GravaErro(ex)
        End Try


    End Sub

    Private Sub CarregarDadosDigital()

        Dim dadosDigital = New FuncionariosDigitais.stDigital
        Dim funcionariosDigitais As FuncionariosDigitais = New FuncionariosDigitais

        If Not IsNothing(dgvGRADE.CurrentRow) Then

            With dgvGRADE.CurrentRow

                ' CChar keeps only the first character of the finger name.
                m_dedo = CChar(.Cells("dedo_nome").Value.ToString)
                funcionariosDigitais.LocalizarDigital(CInt(.Cells("ID").Value), dadosDigital)
                m_listaDigitais.Clear()

                ' Setting the ID puts IniciarCaptura and SalvarDigital into alteration mode for
                ' this row.
                m_digitalID = CInt(.Cells("ID").Value)

            End With

            IniciarCaptura()

        End If

    End Sub

    Private Sub AtualizaDigitaisPessoa()

        ' A selected row is required, but every grid row is then sent.
        If dgvGRADE.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        'Função que comunica com o módulo para fazer a atualização das digitais da pessoa
        Dim digitaisTable As DataTable = New DataTable
        Dim retornoComunicacao As Comunicacao.RetornoComunicacao = Nothing
        Dim delegateMetodoComunicacao As DelegateComunicacao

        lblINFO.Text = m_traducao.TraduzPalavra("Enviando biometrias", False, False)
        HabilitarBotoes(False)
        Application.DoEvents()

        With digitaisTable.Columns
            .Add("template_codigo", GetType(String))
            .Add("template", GetType(String))
            .Add("n_identificador", GetType(String))
            .Add("dedo", GetType(Integer))
            .Add("template_qualidade", GetType(Integer))
        End With

        'Montando dt com as digitais da pessoa
        Dim nIdentificador As String = RetornarNumeroIdentificador()
        Dim template As Byte()

        For Each dgvRow As DataGridViewRow In dgvGRADE.Rows
            ' For IdFace the template is sent as Base64 text.
            template = m_Comunicacao.BuscarTemplatePessoa(CStr(dgvRow.Cells("template_codigo").Value))
            digitaisTable.Rows.Add(dgvRow.Cells("template_codigo").Value.ToString, If(Modelo <> Comunicacao.TipoModelo.IdFace, template.ToString, Convert.ToBase64String(template)), nIdentificador, dgvRow.Cells("dedo").Value, dgvRow.Cells("template_qualidade").Value)
        Next


        ' The lambda writes retornoComunicacao from the pool thread; it is read only after the
        ' wait loop sees the call complete.
        delegateMetodoComunicacao = Sub()

                                        retornoComunicacao = m_Comunicacao.EnviarDigitais(m_dadosEquipamento, digitaisTable)

                                    End Sub

        ' BeginInvoke runs the call on a thread-pool thread, and the callback calls EndInvoke to
        ' finish it.
        Dim result As IAsyncResult = delegateMetodoComunicacao.BeginInvoke(Sub(ar) delegateMetodoComunicacao.EndInvoke(ar), Nothing)

        'Aguardando a requisição
        While Not result.IsCompleted()
            Thread.Sleep(100)
            Application.DoEvents()
        End While

        ' The flag is reset so the next operation starts uncancelled. On cancel,
        ' retornoComunicacao is never read.
        If m_cancelou Then
            m_cancelou = False

        ElseIf retornoComunicacao.Erro Then
            Mensagem(retornoComunicacao.MsgErro, MsgBoxStyle.Critical)

        Else
            AtualizarGrade()
        End If

        HabilitarBotoes(True)

    End Sub

    ''' <summary>
    ''' Uses the same background-call and polling pattern as AtualizaDigitaisPessoa, reading the
    ''' employee's templates from the device by identifier.
    ''' </summary>
    Private Sub RecebeDigitaisPessoa(identificador As String)

        'Função que comunica com o módulo para receber as digitais da pessoa
        Dim retornoComunicacao As Comunicacao.RetornoComunicacao = Nothing

        lblINFO.Text = m_traducao.TraduzPalavra("Recebendo biometrias", False, False)
        HabilitarBotoes(False)
        Application.DoEvents()

        Dim delegateMetodoComunicacao As DelegateComunicacao = Sub()

                                                                   retornoComunicacao = m_Comunicacao.ReceberListaDigitaisPessoa(m_dadosEquipamento, identificador)

                                                               End Sub

        Dim result As IAsyncResult = delegateMetodoComunicacao.BeginInvoke(Sub(ar) delegateMetodoComunicacao.EndInvoke(ar), Nothing)

        'Aguardando a requisição
        While Not result.IsCompleted()
            Thread.Sleep(100)
            Application.DoEvents()
        End While

        If m_cancelou Then
            m_cancelou = False

        ElseIf retornoComunicacao.Erro Then
            Mensagem(retornoComunicacao.MsgErro, MsgBoxStyle.Critical)

        Else
            AtualizarGrade()
        End If

        HabilitarBotoes(True)

    End Sub

    ''' <summary>
    ''' Only the grid's selected rows are deleted from the device, and the grid is reloaded from the
    ''' database afterward.
    ''' </summary>
    Private Sub ApagaDigitaisPessoa()

        If dgvGRADE.Rows.Count = 0 Then Exit Sub

        Dim retornoComunicacao As Comunicacao.RetornoComunicacao = Nothing
        Dim listaTemplates As List(Of String) = New List(Of String)

        lblINFO.Text = "Apagando biometrias"
        HabilitarBotoes(False)
        Application.DoEvents()

        For Each dgvRow As DataGridViewRow In dgvGRADE.SelectedRows
            listaTemplates.Add(dgvRow.Cells("template_codigo").Value.ToString)
        Next

        Dim delegateMetodoComunicacao As DelegateComunicacao = Sub()

                                                                   retornoComunicacao = m_Comunicacao.ApagarDigitais(m_dadosEquipamento, listaTemplates)

                                                               End Sub

        Dim result As IAsyncResult = delegateMetodoComunicacao.BeginInvoke(Sub(ar) delegateMetodoComunicacao.EndInvoke(ar), Nothing)

        'Aguardando a requisição
        While Not result.IsCompleted()
            Thread.Sleep(100)
            Application.DoEvents()
        End While

        If m_cancelou Then
            m_cancelou = False

        ElseIf retornoComunicacao.Erro Then
            Mensagem(retornoComunicacao.MsgErro, MsgBoxStyle.Critical)

        Else
            AtualizarGrade()
        End If

        HabilitarBotoes(True)

    End Sub

    ''' <summary>
    ''' Disables the form's actions during a device call and shows the progress panel; passing True
    ''' restores them.
    ''' </summary>
    Private Sub HabilitarBotoes(habilitar As Boolean)
        'Operações baseadas no modelo IDFace são restritas apenas à exclusão.
        If (Modelo <> Comunicacao.TipoModelo.IdFace) Then
            ' On IDFace the include and alter buttons are never re-enabled, keeping the
            ' restriction set in the load handler.
            btnINCLUIR.Enabled = habilitar
            btnALTERAR.Enabled = habilitar

        End If

        btnEXCLUIR.Enabled = habilitar
        btnCOM_ABRIR.Enabled = habilitar
        btnFECHAR.Enabled = habilitar

        If habilitar Then
            pnlCOMUNICANDO.Visible = False
        Else
            ' Cancel is re-enabled each time because its click handler disables it.
            btnCANCELAR_COMU.Enabled = True
            pnlCOMUNICANDO.Visible = True
        End If

        btnCOM_OK.Enabled = habilitar
        btnCOM_FECHAR.Enabled = habilitar
    End Sub

    ''' <summary>
    ''' Priority: a PIS is resolved through FuncionariosDigitais, otherwise the stored identifier is
    ''' used; with neither, the empty result makes a template code like " - 3".
    ''' </summary>
    Private Function RetornarNumeroIdentificador() As String

        If Not String.IsNullOrEmpty(m_pis) Then

            Return m_funcionariosDigitais.RetornarNIdentificadorFuncionario(m_pis)

        ElseIf Not String.IsNullOrEmpty(m_identificador) Then

            Return m_identificador

        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' Same PIS-first rule as RetornarNumeroIdentificador, falling back to FuncionarioIDBio.
    ''' </summary>
    Private Function RetornarIdFuncionario() As Integer

        If Not String.IsNullOrEmpty(m_pis) Then
            Return m_funcionariosDigitais.RetornarIdFuncionario(m_pis)
        End If

        Return FuncionarioIDBio

    End Function
End Class
