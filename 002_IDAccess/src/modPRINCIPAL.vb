' Shared globals and helpers: startup fills the equipment number, model, app path and mode flags
' here, and the other helpers read them. Per-equipment files are named from the app path plus a
' six-digit equipment number, so both must be set before any file call. Messages go to a dialog
' or, in silent mode, to log.txt, while exceptions are appended to Log-Erros.txt. The rest are
' text helpers for accents, digits, leading zeros, identifiers, hour formatting and converting a
' provisional card number.
Imports System.IO
Imports System.Text
Imports System.Collections.ObjectModel

Module modPRINCIPAL
    Public m_appPath As String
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

    Public barraSirene As Timer
    Public dadosSirene As Tuple(Of Integer, String, String)
    Public coletasMarcadas As ObservableCollection(Of Tuple(Of Integer, String, String))
    Public coletaMarcada As Tuple(Of Integer, String, String)
    Public indexMarcado As Integer = -1

    Public Modulo As Integer
    Public m_tipoSistema As String
    Public Const FORMATO_HORA_MINUTO As String = "HHmm"

    ''' <summary>
    ''' Maps the global model to a biometric type: IdFace gives Face, RepIdx gives Digital_1X, and
    ''' every other model gives Digital_10X.
    ''' </summary>
    Public ReadOnly Property TipoBiometria As Integer
        Get
            Dim tipo As Integer
            Select Case Modelo
                Case Comunicacao.TipoModelo.IdFace
                    tipo = Comunicacao.enumTipoBiometria.Face
                Case Comunicacao.TipoModelo.RepIdx
                    tipo = Comunicacao.enumTipoBiometria.Digital_1X
                Case Else
                    tipo = Comunicacao.enumTipoBiometria.Digital_10X
            End Select
            Return tipo
        End Get
    End Property


    Public Function RetornaCaminhoArquivoConfigs() As String
        ' Relies on m_appPath ending in a backslash; equipment 5 gives the app folder plus
        ' 000005.cfg.
        Return m_appPath & m_numeroEquipamento.ToString("000000") + ".cfg"
    End Function

    ''' <summary>
    ''' Appends one block (separator, timestamp, message, inner exception or a blank line, source,
    ''' stack trace) to Log-Erros.txt in the startup folder.
    ''' </summary>
    Public Sub GravaErro(ByVal e As Exception)

        Dim erro As New StringBuilder

        erro.AppendLine(StrDup(30, "-"c))
        erro.AppendLine(DateAndTime.Now.ToString)
        erro.AppendLine(e.Message)
        If IsNothing(e.InnerException) Then
            erro.AppendLine("")
        Else
            erro.AppendLine(e.InnerException.ToString)
        End If
        erro.AppendLine(e.Source)
        erro.AppendLine(e.StackTrace)

        ' Up to 10 attempts, 500 ms apart, so a log file briefly held by another writer does not
        ' lose the entry; after the tenth failure the entry is dropped without notice.
        For i As Integer = 1 To 10
            Try
                Dim arquivo As New IO.StreamWriter(Application.StartupPath() & "\Log-Erros.txt", True)

                arquivo.WriteLine(erro)
                arquivo.Close()
                arquivo.Dispose()
            Catch ex As Exception
                Threading.Thread.Sleep(500)
                Continue For
            End Try
            Exit For
        Next
    End Sub

    Function Tira_Acentos(ByVal Palavra As String) As String
        Dim ListaAcentos(35) As Char
        Dim ListaSemAcentos(35) As Char

        ListaAcentos(0) = "à"
        ListaAcentos(1) = "À"
        ListaAcentos(2) = "º"
        ListaAcentos(3) = "Ã"
        ListaAcentos(4) = "Â"
        ListaAcentos(5) = "Á"
        ListaAcentos(6) = "Ä"
        ListaAcentos(7) = "Ç"
        ListaAcentos(8) = "É"
        ListaAcentos(9) = "I"
        ListaAcentos(10) = "Ñ"
        ListaAcentos(11) = "Ì"
        ListaAcentos(12) = "Ó"
        ListaAcentos(13) = "Ô"
        ListaAcentos(14) = "Õ"
        ListaAcentos(15) = "Ö"
        ListaAcentos(16) = "Ú"
        ListaAcentos(17) = "Ü"
        ListaAcentos(18) = "á"
        ListaAcentos(19) = "â"
        ListaAcentos(20) = "ñ"
        ListaAcentos(21) = "ä"
        ListaAcentos(22) = "ç"
        ListaAcentos(23) = "é"
        ListaAcentos(24) = "ê"
        ListaAcentos(25) = "ë"
        ListaAcentos(26) = "í"
        ListaAcentos(27) = "ó"
        ListaAcentos(28) = "ô"
        ListaAcentos(29) = "õ"
        ListaAcentos(30) = "ö"
        ListaAcentos(31) = "ú"
        ListaAcentos(32) = "ã"

        ListaSemAcentos(0) = "a"
        ListaSemAcentos(1) = "A"
        ListaSemAcentos(2) = "o"
        ListaSemAcentos(3) = "A"
        ListaSemAcentos(4) = "A"
        ListaSemAcentos(5) = "A"
        ListaSemAcentos(6) = "A"
        ListaSemAcentos(7) = "C"
        ListaSemAcentos(8) = "E"
        ListaSemAcentos(9) = "I"
        ListaSemAcentos(10) = "N"
        ListaSemAcentos(11) = "I"
        ListaSemAcentos(12) = "O"
        ListaSemAcentos(13) = "O"
        ListaSemAcentos(14) = "O"
        ListaSemAcentos(15) = "O"
        ListaSemAcentos(16) = "U"
        ListaSemAcentos(17) = "U"
        ListaSemAcentos(18) = "a"
        ListaSemAcentos(19) = "a"
        ListaSemAcentos(20) = "n"
        ListaSemAcentos(21) = "a"
        ListaSemAcentos(22) = "c"
        ListaSemAcentos(23) = "e"
        ListaSemAcentos(24) = "e"
        ListaSemAcentos(25) = "e"
        ListaSemAcentos(26) = "i"
        ListaSemAcentos(27) = "o"
        ListaSemAcentos(28) = "o"
        ListaSemAcentos(29) = "o"
        ListaSemAcentos(30) = "o"
        ListaSemAcentos(31) = "u"
        ListaSemAcentos(32) = "a"

        ' Each listed character is replaced everywhere by the one at the same index, so the two
        ' arrays must stay aligned; for example "Ação" becomes "Acao".
        For i As Integer = 0 To ListaAcentos.Length - 1
            If Palavra.IndexOf(ListaAcentos(i)) <> -1 Then
                Palavra = Palavra.Replace(ListaAcentos(i), ListaSemAcentos(i))
            End If
        Next
        Tira_Acentos = Palavra
    End Function

    ''' <summary>
    ''' Keeps only characters Char.IsNumber accepts, reading the argument through ToString; "(11)
    ''' 9876-54" gives "11987654", and text with no digits gives "0" rather than an empty string.
    ''' </summary>
    Function Somente_Numeros(ByVal campo) As String
        Dim VariavelTexto As String
        Dim SoNumeros As New StringBuilder
        Dim Caracter As Char

        VariavelTexto = campo.ToString

        For i As Integer = 0 To VariavelTexto.Length - 1
            Caracter = VariavelTexto(i)
            If Char.IsNumber(Caracter) Then
                SoNumeros.Append(Caracter)
            End If
        Next i

        If SoNumeros.Length = 0 Then
            SoNumeros.Append("0")
        End If

        Somente_Numeros = SoNumeros.ToString

    End Function

    ''' <summary>
    ''' Trims, then returns the text from the first non-zero character: "  00120 " gives "120",
    ''' while Nothing, empty or all zeros give an empty string.
    ''' </summary>
    Function TiraZerosEsquerda(ByVal texto As String) As String
        Dim TextoZerado As String = ""
        If Not texto Is Nothing Then
            texto = texto.Trim
            For i As Integer = 0 To texto.Length - 1
                If Not texto.Chars(i) = "0" Then
                    TextoZerado = texto.Substring(i)
                    Exit For
                End If
            Next
        End If
        Return TextoZerado
    End Function

    ''' <summary>
    ''' After leading zeros are stripped, accepts an empty result (so "000" passes) or a numeric
    ''' value of at most 8 characters above zero; "000123" passes, "123456789" fails on length.
    ''' </summary>
    Function ValidaNIdentificador(ByVal NIdentificador As String) As Boolean
        NIdentificador = TiraZerosEsquerda(NIdentificador)
        If (NIdentificador.Length <= 8 AndAlso IsNumeric(NIdentificador) AndAlso CInt(NIdentificador) > 0) OrElse NIdentificador.Equals(String.Empty) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reads the first line of UltimoNSR plus the six-digit equipment number plus .cfg in the app
    ''' folder, e.g. UltimoNSR000012.cfg for equipment 12; a missing file or empty first line yields
    ''' "0".
    ''' </summary>
    Function RetornaUltimoNSR() As String
        Dim arquivoNSR As String = m_appPath & "UltimoNSR"

        arquivoNSR &= m_numeroEquipamento.ToString("000000")
        arquivoNSR &= ".cfg"

        Dim nroNSR As String = "0"
        If File.Exists(arquivoNSR) Then
            Using Leitor = New StreamReader(arquivoNSR, Encoding.Default)
                If Not Leitor.EndOfStream Then
                    nroNSR = Leitor.ReadLine
                End If
            End Using
        End If

        If nroNSR = "" Then nroNSR = "0"
        Return nroNSR

    End Function

    ''' <summary>
    ''' Overwrites the same file RetornaUltimoNSR reads, storing the value without leading zeros;
    ''' "000" is written as an empty line, which reads back as "0".
    ''' </summary>
    Sub SalvarUltimoNSR(nsr As String)
        Dim arquivoNSR As String = m_appPath & "UltimoNSR"

        arquivoNSR &= m_numeroEquipamento.ToString("000000")
        arquivoNSR &= ".cfg"

        Using Escritor As New StreamWriter(arquivoNSR)
            Escritor.WriteLine(TiraZerosEsquerda(nsr))
            Escritor.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Centers controle inside pai using integer halves; a parent whose direct base type is Form
    ''' loses 34 pixels of height first, and any exception while setting Location is ignored.
    ''' </summary>
    Public Sub CentralizaObjeto(ByVal controle As Control, ByVal pai As Control)
        Dim alturaTela As Integer = pai.Height

        If pai.GetType.BaseType Is GetType(Form) Then
            alturaTela -= 34
        End If

        Try
            With controle
                .Location = New Point((pai.Width \ 2) - (.Width \ 2), (alturaTela \ 2) - (.Height \ 2))
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' True when no character differs from '0', so an empty string also counts as zero; "000" is
    ''' true, "010" false.
    ''' </summary>
    Public Function EhZero(N_Identificador As String) As Boolean
        Dim resultado As Boolean = True

        For Each c As Char In N_Identificador
            If c <> "0" Then
                resultado = False
                Exit For
            End If
        Next
        Return resultado
    End Function

    ''' <summary>
    ''' In silent mode the text is appended with a timestamp to log.txt in the app folder and Ok is
    ''' returned without prompting; otherwise a MsgBox titled by the model returns the user's
    ''' choice.
    ''' </summary>
    Public Function Mensagem(msg As String, estilo As MsgBoxStyle) As MsgBoxResult
        If m_silence Then
            Using writer = New StreamWriter(m_appPath + "log.txt", True, Encoding.Default)
                writer.WriteLine(DateAndTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + " - " + msg)
            End Using
        Else
            Return MsgBox(msg, estilo, If(Modelo = Comunicacao.TipoModelo.IdFlex, "iDFlex", "iDAccess"))
        End If
        Return MsgBoxResult.Ok
    End Function

    ''' <summary>
    ''' Whole hours, then leftover minutes, each padded to two digits: 135 gives "02:15", and hours
    ''' do not wrap at 24, so 1500 gives "25:00".
    ''' </summary>
    Public Function HoraMinutos(Minutos As Integer) As String
        Dim stb As New StringBuilder
        Dim H As Integer

        H = Minutos \ 60
        stb.Append(H.ToString("00"))

        stb.Append(":")

        Minutos -= (H * 60)
        stb.Append(Minutos.ToString("00"))

        Return stb.ToString
    End Function

    ''' <summary>
    ''' Tira os zeros a esquerda da string
    ''' </summary>
    ''' <param name="texto">Texto que será tirado os zeros</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function TirarZerosEsquerda(ByVal texto As String) As String
        If texto Is Nothing Then
            Return String.Empty
        End If

        Dim itemCarregadoZerosRetirados As String = String.Empty
        texto = texto.Trim()
        For i As Integer = 0 To texto.Length - 1

            If Not texto.Chars(i) = "0" Then
                ' Mid is 1-based, so i + 1 starts at the first non-zero character, giving the same
                ' result as TiraZerosEsquerda.
                itemCarregadoZerosRetirados = Mid(texto, (i + 1))
                Exit For
            End If
        Next
        Return itemCarregadoZerosRetirados
    End Function

    ''' <summary>
    ''' Converte o numero provisório digitado no cadastro para o formado enviando ao equipamento
    ''' </summary>
    ''' <param name="nProvisorio">Numero provisório cadastrado no sistema</param>
    ''' <param name="cartaoConvertido">Número provisório convertido</param>
    ''' <returns>Retorna uma string com a mensagem de erro caso ocorra, ou vazio caso tenha conseguido converter.</returns>
    ''' <remarks></remarks>
    Public Function ConverterNumeroProvisorioParaEnvio(nProvisorio As String,
                                         ByRef cartaoConvertido As UInt64) As String

        If String.IsNullOrEmpty(nProvisorio) Then
            Return "Número provisório vazio"
        End If

        ' Codigo normal, onde deve existir somente um número no provisório
        If Not nProvisorio.Contains(",") Then

            ' Without a comma the whole text must parse as one unsigned 64-bit number.
            If Not UInt64.TryParse(nProvisorio, cartaoConvertido) Then
                Return "Número provisório inválido."
            End If

            Return String.Empty

        End If

        ' Parte do código que trata a conversão do número no formato 4Bytes 4Bytes,
        ' exemplo:  3456, 204

        ' Pega os 4 digitos mais altos
        Dim parteAlta As UInt64
        ' With a comma, the text before it is the high part and the text after it the low part;
        ' "3456, 204" gives "3456" and " 204", and TryParse's default style accepts the
        ' surrounding space.
        Dim parteAltaSTr As String = nProvisorio.Substring(0, nProvisorio.IndexOf(","))

        If String.IsNullOrEmpty(parteAltaSTr) Then
            Return "Número provisório inválido."
        End If

        If Not UInt64.TryParse(parteAltaSTr, parteAlta) Then
            Return "Nº Provisório maior que o suportado pelo equipamento"
        End If
        ' Pega os 4 digitos mais baixos
        Dim parteBaixa As UInt64
        Dim parteBaixaSTr As String = nProvisorio.Substring(nProvisorio.IndexOf(",") + 1)

        If String.IsNullOrEmpty(parteBaixaSTr) Then
            Return "Número provisório inválido."
        End If

        If Not UInt64.TryParse(parteBaixaSTr, parteBaixa) Then
            Return "Nº Provisório maior que o suportado pelo equipamento"
        End If

        Try
            ' The high part is shifted up 32 bits (times 4294967296) and the low part added:
            ' "3456, 204" gives 3456 × 4294967296 + 204 = 14843406975180. A sum beyond UInt64's
            ' range raises OverflowException, reported as too large for the equipment.
            cartaoConvertido = Convert.ToUInt64((parteAlta * 4294967296.0) + parteBaixa)
        Catch ex As OverflowException
            Return "Nº Provisório maior que o suportado pelo equipamento"
        End Try

        Return String.Empty
    End Function

End Module
