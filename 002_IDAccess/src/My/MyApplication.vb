
' Turns the command line into global settings at startup and picks the first form. The first
' argument is the equipment number. The first argument containing a slash picks a scheduled mode,
' and any such mode turns on silent messaging. The words idflex or idface set the model, the
' second argument picks the form, and a bad or unknown action ends the process.
Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            Dim formulario As Form = Nothing

            Try
                ' Set first, with a trailing backslash, because config, NSR and log paths
                ' elsewhere are built by plain concatenation onto it.
                m_appPath = My.Application.Info.DirectoryPath
                If Not m_appPath.EndsWith("\") Then
                    m_appPath &= "\"
                End If

                ' A non-numeric value leaves the number at 0; with no arguments at all the index
                ' throws and lands in the Catch.
                Integer.TryParse(My.Application.CommandLineArgs(0), m_numeroEquipamento)

                ' Only the first slash argument counts, lowercased; with none, ?. yields Nothing
                ' and no Case matches.
                Select Case My.Application.CommandLineArgs.Where(Function(x) x.Contains("/")).FirstOrDefault()?.ToLower()
                    Case "/datahora"
                        m_agendaDataHora = True
                    Case "/lista"
                        m_agendaLista = True
                    Case "/horarios"
                        m_agendaHorarios = True
                    Case "/sirene"
                        m_agendaSirene = True
                    Case "/coleta"
                        m_agendaColeta = True
                End Select

                If My.Application.CommandLineArgs.Any(Function(x) x.ToLower() = "idflex") Then
                    Modelo = Comunicacao.TipoModelo.IdFlex
                End If

                ' Checked after idflex, so when both words appear the model ends as IdFace.
                If My.Application.CommandLineArgs.Any(Function(x) x.ToLower() = "idface") Then
                    Modelo = Comunicacao.TipoModelo.IdFace
                End If

                If m_agendaDataHora OrElse m_agendaLista OrElse m_agendaHorarios OrElse m_agendaSirene OrElse m_agendaColeta Then
                    m_silence = True
                End If

                ' Silent mode is already decided here, so a missing second argument in a scheduled
                ' run is written to log.txt instead of shown in a dialog.
                Select Case My.Application.CommandLineArgs(1).ToLower()
                    Case "config"
                        formulario = My.Forms.frmCONFIG
                    Case "env"
                        formulario = My.Forms.frmENVIAR
                    Case "rec"
                        formulario = My.Forms.frmRECEBER
                    Case "mandig"
                        formulario = My.Forms.frmMANUTENCAO_BIOMETRIA
                    Case "caddig"
                        formulario = My.Forms.frmFUNCIONARIO_DIGITAIS
                        FuncionarioIDBio = CInt(My.Application.CommandLineArgs(2))
                End Select
            Catch ex As Exception
                Mensagem("Parâmetros incorretos", MsgBoxStyle.Critical)
                GravaErro(ex)
                End
            End Try

            If formulario Is Nothing Then
                End
            Else
                My.Application.MainForm = formulario
            End If
        End Sub

    End Class

End Namespace
