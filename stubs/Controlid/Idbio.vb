' Stand-in for Control iD's SDK: Idbio, the iDBio USB fingerprint reader, a device. A finger on it is a
' greyscale image file (binary PGM) named by the environment variable IDBIO_IMAGE, as with the FS80
' stand-in; the reader makes and joins templates as the terminal stand-in does.
Public Class Idbio

    Public Class ImagemDigital
        Public imageBuf As Byte()
        Public largura As Integer
        Public altura As Integer
        Public template As String
        Public qualidade As Integer
    End Class

    Private Shared ReadOnly Property Arquivo As String
        Get
            Return Environment.GetEnvironmentVariable("IDBIO_IMAGE")
        End Get
    End Property

    Public Function VerificarDispositivoConectado() As Boolean
        Return Not String.IsNullOrEmpty(Arquivo) AndAlso IO.File.Exists(Arquivo)
    End Function

    Public Function CapturarDigital(ByRef imagem As ImagemDigital) As Boolean
        Dim dados = IO.File.ReadAllBytes(Arquivo)
        Dim campos As New List(Of Integer)
        Dim posicao = 2
        While campos.Count < 3
            While Char.IsWhiteSpace(Chr(dados(posicao)))
                posicao += 1
            End While
            Dim inicio = posicao
            While Not Char.IsWhiteSpace(Chr(dados(posicao)))
                posicao += 1
            End While
            campos.Add(CInt(Text.Encoding.ASCII.GetString(dados, inicio, posicao - inicio)))
        End While
        imagem = New ImagemDigital With {.largura = campos(0), .altura = campos(1), .imageBuf = dados.Skip(posicao + 1).Take(campos(0) * campos(1)).ToArray()}
        Dim resultado = Terminal.Servidor.ExtrairTemplate(imagem.imageBuf, imagem.largura, imagem.altura)
        imagem.template = CStr(resultado("template"))
        imagem.qualidade = CInt(resultado("quality"))
        Return True
    End Function

    Public Function ImageBufferToBitmap(imagem As Byte(), largura As Integer, altura As Integer) As Bitmap
        Dim bmp As New Bitmap(largura, altura)
        For y = 0 To altura - 1
            For x = 0 To largura - 1
                bmp.SetPixel(x, y, Color.FromArgb(imagem(y * largura + x), imagem(y * largura + x), imagem(y * largura + x)))
            Next
        Next
        Return bmp
    End Function

    Public Sub FinalizarScanner()
    End Sub

    Public Function MergeTemplates(template1 As Byte(), template2 As Byte(), template3 As Byte(), ByRef juntado As Byte()) As Boolean
        Try
            Dim resultado = Terminal.Servidor.CompararTemplates(template1.Concat(template2).Concat(template3).ToArray(), {template1.Length, template2.Length, template3.Length})
            juntado = Convert.FromBase64String(CStr(resultado("template")))
            Return True
        Catch ex As Terminal.Servidor.ErroTerminal
            Return False
        End Try
    End Function

End Class
