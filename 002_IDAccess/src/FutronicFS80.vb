' Captures a single fingerprint image from a Futronic scanner through the native ftrScanAPI
' library and converts it into a grayscale Bitmap. CapturarDigital drives the sequence: it opens
' the device, polls until a finger is detected, reads the raw frame, and closes the device in
' every case. The m_scanner handle is the only shared state, and a zero handle means no device is
' open. The raw bytes are returned alongside the bitmap and its dimensions.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Public Class FutronicFS80
    Private Const TIMEOUT_CAPTURA As Int32 = 10

    Private Declare Function ftrScanIsFingerPresent Lib "ftrScanAPI.dll" (ByVal ftrHandle As IntPtr, ByRef pFrameParameters As _FTRSCAN_FRAME_PARAMETERS) As Boolean
    Private Declare Function ftrScanOpenDevice Lib "ftrScanAPI.dll" () As IntPtr
    Private Declare Sub ftrScanCloseDevice Lib "ftrScanAPI.dll" (ByVal ftrHandle As IntPtr)
    Private Declare Function ftrScanGetImageSize Lib "ftrScanAPI.dll" (ByVal ftrHandle As IntPtr, ByRef pImageSize As _FTRSCAN_IMAGE_SIZE) As Boolean
    Private Declare Function ftrScanGetImage Lib "ftrScanAPI.dll" (ByVal ftrHandle As IntPtr, ByVal nDose As Int32, ByVal pBuffer() As Byte) As Boolean

    <StructLayout(LayoutKind.Sequential)>
    Private Structure _FTRSCAN_IMAGE_SIZE
        Public nWidth As Int32
        Public nHeight As Int32
        Public nImageSize As Int32
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Private Structure _FTRSCAN_FAKE_REPLICA_PARAMETERS
        Private bCalculated As Boolean
        Private nCalculatedSum1 As Int32
        Private nCalculatedSumFuzzy As Int32
        Private nCalculatedSumEmpty As Int32
        Private nCalculatedSum2 As Int32
        Private dblCalculatedTremor As Double
        Private dblCalculatedValue As Double
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Private Structure _FTRSCAN_FRAME_PARAMETERS
        Private nContrastOnDose2 As Int32
        Private nContrastOnDose4 As Int32
        Private nDose As Int32
        Private nBrightnessOnDose1 As Int32
        Private nBrightnessOnDose2 As Int32
        Private nBrightnessOnDose3 As Int32
        Private nBrightnessOnDose4 As Int32
        Private FakeReplicaParams As _FTRSCAN_FAKE_REPLICA_PARAMETERS
        Private Reserved As _FTRSCAN_FAKE_REPLICA_PARAMETERS
    End Structure

    ''' <summary>
    ''' Native device handle; IniciarScanner reuses a non-zero handle and FinalizarScanner resets it
    ''' to zero after closing.
    ''' </summary>
    Private m_scanner As IntPtr

    Public Structure ImagemDigital
        Public Imagem As Bitmap
        Public Largura As Int32
        Public Altura As Int32
        Public Dados As Byte()
    End Structure

#Region "Métodos Públicos"
    ''' <summary>
    ''' Returns True only when a bitmap was produced; imagem is cleared first so a failed or
    ''' timed-out capture leaves it empty.
    ''' </summary>
    Public Function CapturarDigital(ByRef imagem As ImagemDigital) As Boolean
        imagem = Nothing

        If Not IniciarScanner() Then
            Return False
        End If

        Dim dataInicio As New TimeSpan(Now.Ticks)

        Try
            Do While Now.Subtract(dataInicio).Second < TIMEOUT_CAPTURA
                ' Busy-polls the device with no delay between checks until a finger is detected or
                ' the loop condition ends.
                If TemDedoPresente() Then
                    imagem = BuscarImagem()
                    System.Threading.Thread.Sleep(200)
                    Exit Do
                End If
            Loop
        Finally
            ' Reached on the capture, the timeout and the error path, so the handle is always
            ' released once opened.
            FinalizarScanner()
        End Try

        ' If no finger was seen or BuscarImagem returned Nothing, the structure's Imagem field is
        ' Nothing and the result is False.
        Return (imagem.Imagem IsNot Nothing)
    End Function
#End Region

#Region "Métodos Privados"
    Private Function IniciarScanner() As Boolean
        If Not EstaConectado() Then
            m_scanner = ftrScanOpenDevice()
        End If

        Return EstaConectado()
    End Function

    Private Function EstaConectado() As Boolean
        Return m_scanner <> IntPtr.Zero
    End Function

    Private Sub FinalizarScanner()
        If EstaConectado() Then
            ftrScanCloseDevice(m_scanner)
            m_scanner = IntPtr.Zero
        End If
    End Sub

    ''' <summary>
    ''' The frame parameters are filled by the native call and then discarded; only the presence
    ''' flag is used.
    ''' </summary>
    Private Function TemDedoPresente() As Boolean
        Dim frame As New _FTRSCAN_FRAME_PARAMETERS

        Return ftrScanIsFingerPresent(m_scanner, frame)
    End Function

    Private Function BuscarImagem() As ImagemDigital
        If Not EstaConectado() Then
            Return Nothing
        End If

        Dim resultado As New ImagemDigital
        Dim tamanhoImagem As New _FTRSCAN_IMAGE_SIZE

        ' A failed size query or read gives no image, so the capture fails instead of returning a
        ' blank one.
        If Not ftrScanGetImageSize(m_scanner, tamanhoImagem) Then
            Return Nothing
        End If

        ' Allocates exactly nImageSize bytes, and the pixel loop below expects at least width
        ' times height of them.
        Dim dados(tamanhoImagem.nImageSize - 1) As Byte
        If Not ftrScanGetImage(m_scanner, 4, dados) Then
            Return Nothing
        End If

        Dim img As New Bitmap(tamanhoImagem.nWidth, tamanhoImagem.nHeight)
        Dim cor As Int32

        For x As Int32 = 0 To tamanhoImagem.nWidth - 1
            For y As Int32 = 0 To tamanhoImagem.nHeight - 1
                ' Raw bytes are row-major and inverted: with width 4, pixel x=1, y=2 reads index
                ' 9, and a byte of 200 becomes gray level 55.
                cor = 255 - dados(y * tamanhoImagem.nWidth + x)
                img.SetPixel(x, y, Color.FromArgb(cor, cor, cor))
            Next
        Next

        resultado.Imagem = img
        resultado.Largura = tamanhoImagem.nWidth
        resultado.Altura = tamanhoImagem.nHeight
        resultado.Dados = dados

        Return resultado
    End Function
#End Region
End Class
