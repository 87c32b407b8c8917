Imports System.IO
Imports Galnelia.Biometria
Imports System.Collections.ObjectModel

Module modPRINCIPAL
    Public cnServidor As clsCONEXAO_SERVIDOR
    Public cnIDbio As clsCONEXAO_SERVIDOR

    Public m_appPath As String
    Public cnGalneliaLocal As SQLite
    Public cnGalneliaCentral As SQLServer

    Public Licenca As LicencaUso

    Public Modelo As Comunicacao.TipoModelo
    Public FuncionarioIDBio As Integer

    Public sincronismoConexaoAberta As Boolean

    Public m_equipamento As Comunicacao
    Public m_numeroEquipamento As Integer

    Public m_equipamento1 As Comunicacao
    Public m_numeroEquipamento1 As Integer

    Public m_ControlFlexList As Boolean
    Public m_ControlFlexData As Boolean
    Public m_ControlFlexRemote As Boolean
    Public m_agendaDataHora As Boolean
    Public m_agendaLista As Boolean
    Public m_agendaHorarios As Boolean
    Public m_agendaSirene As Boolean
    Public m_agendaColeta As Boolean
    Public m_silence As Boolean

    Public m_sirene As New Sirene
    Public barraSirene As Timer
    Public dadosSirene As Tuple(Of Integer, String, String)
    Public coletasMarcadas As ObservableCollection(Of Tuple(Of Integer, String, String))
    Public coletaMarcada As Tuple(Of Integer, String, String)
    Public indexMarcado As Integer = -1

    Public Modulo As Integer

    ''' <summary>
    ''' Each call overwrites the log, so only the latest error is kept. Any failure while writing,
    ''' including an unset m_appPath, is swallowed, so logging never throws.
    ''' </summary>
    Public Sub GravaErro(ByVal Ex As Exception)
        Try
            File.WriteAllText(Path.Combine(m_appPath, "idAccess_error.log"), Ex.ToString())
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Nothing is shown while m_silence is set, so scheduled runs never wait on a dialog.
    ''' </summary>
    Public Sub Mensagem(ByVal mensagem As String, ByVal style As MsgBoxStyle)

        If Not m_silence Then
            MsgBox(mensagem, style, "Integração IDAccess")
        End If

    End Sub

End Module
