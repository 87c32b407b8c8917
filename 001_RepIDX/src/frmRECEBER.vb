''' <summary>
''' Receives records from a device on a background thread while the form stays responsive, shows the
''' outcome and then closes itself. Load creates the Comunicacao object, Shown starts Coleta and
''' pumps messages until it ends, and the cancel button forwards to that object.
''' </summary>
Public Class frmRECEBER

    Private _objCOM As Comunicacao
    Private _ret As Comunicacao.RetornoComunicacao

    Private Sub Coleta()
        ' Control updates go through Invoke because Coleta runs off the UI thread.
        Me.Invoke(Sub()
                      btnCANCELAR.Enabled = True
                  End Sub)

        Dim ret = _objCOM.ReceberRegistros()
        Me.Invoke(Sub()
                      If ret.Erro Then
                          Mensagem(ret.MsgErro, ret.EstiloMsg)

                      Else

                          Mensagem("Recebimento dos dados concluído com sucesso", vbInformation)

                      End If
                  End Sub)
    End Sub

    Private Sub btnCANCELAR_Click(sender As Object, e As EventArgs) Handles btnCANCELAR.Click
        _objCOM.Cancelar()
    End Sub

    Private Sub frmRECEBER_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        _objCOM = New Comunicacao(_numeroEquipamento)

    End Sub

    Private Sub frmRECEBER_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Dim t = New System.Threading.Thread(AddressOf Coleta)

        t.Start()
        While t.IsAlive
            System.Threading.Thread.Sleep(50)
            Application.DoEvents()
        End While

        Me.Close()

    End Sub

End Class
