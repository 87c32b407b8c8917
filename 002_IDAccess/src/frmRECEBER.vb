' Receives stored records from an access device and then closes the application. On load, the
' connection settings are read from a text file, one value per line, into m_dadosEquipamento along
' with the last record number. When the form is shown, Coleta runs ReceberRegistros on a worker
' thread with those settings and reports success or the error message, while the UI thread waits.
' Cancel only ends that wait.
Imports System.IO
Imports System.Text

Public Class frmRECEBER
    Dim m_objCOM As Comunicacao = New Comunicacao
    Private m_ret As Comunicacao.RetornoComunicacao = New Comunicacao.RetornoComunicacao
    Private m_dadosEquipamento As Comunicacao.ConfiguracaoIdAccess = New Comunicacao.ConfiguracaoIdAccess
    Private m_cancelou As Boolean
    Private m_traducao As New Secullum.Traducao.Traducao

    Private Sub Coleta()
        Dim RetornoComunicacao As Comunicacao.RetornoComunicacao = m_objCOM.ReceberRegistros(m_dadosEquipamento, False)
        If RetornoComunicacao.Erro Then
            Mensagem(RetornoComunicacao.MsgErro, MsgBoxStyle.Critical)
        Else
            Mensagem(m_traducao.TraduzPalavra("Recebimento dos dados concluído com sucesso", False, False), MsgBoxStyle.Information)
        End If
    End Sub

    Private Sub CarregarConfiguracoes()

        Try
            Dim caminhoArquivoConfiguracoes As String = RetornaCaminhoArquivoConfigs()

            If File.Exists(caminhoArquivoConfiguracoes) Then
                ' Lines are read in fixed order: IP, port, subnet mask, gateway, user, password; a
                ' missing or non-numeric port line makes CInt throw and lands in the Catch.
                Using read = New StreamReader(caminhoArquivoConfiguracoes, Encoding.Default)
                    m_dadosEquipamento.Ip = read.ReadLine
                    m_dadosEquipamento.Porta = CInt(read.ReadLine)
                    m_dadosEquipamento.MascaraSubRede = read.ReadLine
                    m_dadosEquipamento.Gateway = read.ReadLine
                    m_dadosEquipamento.Usuario = read.ReadLine
                    m_dadosEquipamento.Senha = read.ReadLine
                    read.Close()
                End Using
            End If

            ' Set even when the settings file is absent, in which case the other fields keep their
            ' defaults.
            m_dadosEquipamento.UltimoIdRegistrosOffline = CLng(RetornaUltimoNSR())
        Catch ex As Exception
            Mensagem(m_traducao.TraduzPalavra("Falha ao carregar dados de configuração", False, False), MsgBoxStyle.Critical)
            GravaErro(ex)
            ' Nothing is received with incomplete settings, as the last record number may not be
            ' read yet.
            End
        End Try
    End Sub

    Private Sub btnCANCELAR_Click(sender As Object, e As EventArgs) Handles btnCANCELAR.Click
        m_cancelou = True
    End Sub

    Private Sub frmRECEBER_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CarregarConfiguracoes()
        m_objCOM = New Comunicacao
        m_traducao.TraduzTela(Me, Nothing, False, False)
    End Sub

    Private Sub frmRECEBER_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Dim threadColeta As New Threading.Thread(New Threading.ThreadStart(AddressOf Coleta))
        threadColeta.Start()

        ' Polling every 50 ms with DoEvents keeps the form responsive so the Cancel click can set
        ' m_cancelou.
        While threadColeta.IsAlive AndAlso Not m_cancelou
            Threading.Thread.Sleep(50)
            Application.DoEvents()
        End While
        m_cancelou = False
        End
    End Sub
End Class
