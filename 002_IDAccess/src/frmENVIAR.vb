' Sends the date and time or the employee list to an IdAccess device through Comunicacao, on a
' worker thread. On load it reads the device settings into m_dadosEquipamento and translates the
' screen. In silent mode it runs the scheduled sends and closes itself. Each send disables the
' links, starts a thread that stores its result in m_ret, and pumps messages until that thread
' ends. Only then is the result read and reported, unless the user cancelled.
Imports System.IO
Imports System.Threading

Public Class frmENVIAR
    Dim m_objCOM As New Comunicacao
    ''' <summary>
    ''' Written by the worker thread and read on the UI thread only after that thread has ended.
    ''' </summary>
    Dim m_ret As New Comunicacao.RetornoComunicacao
    Dim m_dadosEquipamento As New Comunicacao.ConfiguracaoIdAccess

    ''' <summary>
    ''' Set by the cancel button to suppress the result message. It is cleared after each send.
    ''' </summary>
    Dim m_cancelou As Boolean

    Dim m_traducao As New Secullum.Traducao.Traducao

#Region "Form"

    ''' <summary>
    ''' Settings are loaded before the screen is adjusted, and m_objCOM is replaced with a fresh
    ''' instance before any send can start.
    ''' </summary>
    Private Sub frmENVIAR_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' carrega configurações
        Call CarregarConfiguracoes()

        ' arruma tela
        Call AjustarTela()

        'inicializa comunicação
        m_objCOM = New Comunicacao()

        ' The handlers are called directly with Nothing as e, which they never use. Each one
        ' blocks in its wait loop, so the date/time send finishes before the employee send starts,
        ' and both finish before Close.
        If m_silence Then
            If m_agendaDataHora Then
                lnkDATA_HORA_LinkClicked(sender, Nothing)
            End If

            If m_agendaLista Then
                lnkFUNCIONARIOS_LinkClicked(sender, Nothing)
            End If

            ' Fecha o form
            Me.Close()
        End If
    End Sub

    Private Sub btnFECHAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFECHAR.Click
        Call Me.Close()
    End Sub

    Private Sub lnkDATA_HORA_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDATA_HORA.LinkClicked

        Call HabilitaLinks(False)

        Dim threadENV As New Thread(AddressOf EnviarDataHora)
        threadENV.Start()

        ' Pumps messages every 50 ms so the Cancel button can be clicked. Cancelling only drops
        ' the message: the wait goes on while the worker thread still uses m_objCOM and m_ret, so
        ' the links come back only when no send is running.
        While threadENV.IsAlive
            Threading.Thread.Sleep(50)
            System.Windows.Forms.Application.DoEvents()
        End While

        ' After a cancel, the send has still run to completion, but its outcome in m_ret is
        ' discarded without a message.
        If Not m_cancelou Then
            If m_ret.Erro Then
                Call Mensagem(m_ret.MsgErro, vbCritical + vbOKOnly)
            Else
                Call Mensagem(m_traducao.TraduzPalavra("Data e hora enviadas com sucesso"), vbInformation + vbOKOnly)
            End If
        End If

        Call HabilitaLinks(True)
        ' Reset so the next send shows its message.
        m_cancelou = False

    End Sub
    Private Sub lnkFUNCIONARIOS_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkFUNCIONARIOS.LinkClicked

        Call HabilitaLinks(False)

        Dim threadENV As New Thread(AddressOf EnviarFuncionarios)
        threadENV.Start()

        While threadENV.IsAlive
            Threading.Thread.Sleep(50)
            System.Windows.Forms.Application.DoEvents()
        End While

        If Not m_cancelou Then
            If m_ret.Erro Then
                Call Mensagem(m_ret.MsgErro, vbCritical + vbOKOnly)
            Else
                Call Mensagem(m_traducao.TraduzPalavra("Funcionários enviados com sucesso"), vbInformation + vbOKOnly)
            End If
        End If

        m_cancelou = False

        Call HabilitaLinks(True)

    End Sub
    Private Sub btnCANCELAR_COMU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCANCELAR_COMU.Click
        m_cancelou = True
    End Sub

#End Region

#Region "Métodos"
    ''' <summary>
    ''' With False, both links are disabled so a second send cannot start while a thread is using
    ''' m_objCOM, and the communicating panel is shown. True reverses both.
    ''' </summary>
    Private Sub HabilitaLinks(ByVal Habilitar As Boolean)
        Me.lnkDATA_HORA.Enabled = Habilitar
        Me.lnkFUNCIONARIOS.Enabled = Habilitar
        Me.pnlCOMUNICANDO.Visible = Not Habilitar
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and hands its result back only through m_ret.
    ''' </summary>
    Private Sub EnviarDataHora()
        m_ret = m_objCOM.EnviarDataHora(m_dadosEquipamento)
    End Sub
    Private Sub EnviarFuncionarios()
        m_ret = m_objCOM.EnviarFuncionarios(m_dadosEquipamento)
    End Sub

    Private Sub AjustarTela()
        Call CentralizaObjeto(Me.pnlCOMUNICANDO, Me)

        'Traduz tela
        Call m_traducao.TraduzTela(Me)
    End Sub

    ''' <summary>
    ''' The settings file is read as seven lines in a fixed order: IP, port, mask, gateway, user,
    ''' password, and the provisional-number flag. If the file is missing, the fields keep their
    ''' defaults.
    ''' </summary>
    Private Sub CarregarConfiguracoes()

        Try
            Dim arquivoSistema As String = RetornaCaminhoArquivoConfigs()
            If File.Exists(arquivoSistema) Then
                Using sr As New StreamReader(arquivoSistema, System.Text.Encoding.Default)
                    m_dadosEquipamento.Ip = sr.ReadLine()
                    ' A non-numeric line here, or a non-boolean flag line below, throws. Fields
                    ' already read stay set, and the last NSR is skipped.
                    m_dadosEquipamento.Porta = CInt(sr.ReadLine())
                    m_dadosEquipamento.MascaraSubRede = sr.ReadLine()
                    m_dadosEquipamento.Gateway = sr.ReadLine()
                    m_dadosEquipamento.Usuario = sr.ReadLine()
                    m_dadosEquipamento.Senha = sr.ReadLine()
                    m_dadosEquipamento.UsarNumeroProvisorio = CBool(sr.ReadLine())
                    sr.Close()
                End Using
            End If

            ' This runs even when there is no settings file.
            m_dadosEquipamento.UltimoIdRegistrosOffline = CLng(RetornaUltimoNSR())

        Catch ex As Exception
            Call Mensagem(m_traducao.TraduzPalavra("Falha ao carregar dados de configuração"), vbCritical)
            Call GravaErro(ex)
        End Try

    End Sub
#End Region


End Class
