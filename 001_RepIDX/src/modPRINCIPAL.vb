Imports System.IO
Imports System.Text

Module modPRINCIPAL
    ''' <summary>
    ''' Shared equipment number, written zero-padded to six digits in the configuration and NSR file
    ''' names.
    ''' </summary>
    Public _numeroEquipamento As Integer
    ''' <summary>
    ''' Concatenated directly with file names, so it must already end with a path separator.
    ''' </summary>
    Public _appPath As String
    Public EhModeloRepiDClass As Boolean

    ''' <summary>
    ''' Portaria 671: the employee's document is the CPF. A setting in configs, as CONTROLIDHAMSTER is.
    ''' </summary>
    Public ReadOnly Property UsaPortaria671 As Boolean
        Get
            Dim dt = New BancoDeDados().RetornaTabela("select valor from configs where ucase(nome) = 'USAPORTARIA671'")
            ' False when the setting row is missing; true only when its first value is exactly
            ' "1".
            Return dt.Rows.Count <> 0 AndAlso dt.Rows(0)(0).ToString() = "1"
        End Get
    End Property

    Public Function RetornaCaminhoArquivoConfigs() As String
        ' For equipment 42 this yields _appPath & "000042.cfg".
        Return _appPath & _numeroEquipamento.ToString("000000") + ".cfg"
    End Function

    Function RetornaUltimoNSR() As String
        Dim arquivoNSR As String = _appPath & "UltimoNSR" & _numeroEquipamento.ToString("000000") & ".cfg"
        Dim nroNSR As String = "0"
        If File.Exists(arquivoNSR) Then
            Using Leitor = New StreamReader(arquivoNSR, Encoding.Default)
                If Not Leitor.EndOfStream Then
                    ' Only the first line of the file is read as the last NSR.
                    nroNSR = Leitor.ReadLine
                End If
            End Using
        End If
        ' A missing file or an empty first line both come back as "0", so callers always receive
        ' some value.
        If nroNSR = "" Then nroNSR = "0"
        Return nroNSR
    End Function

    Sub SalvarUltimoNSR(nsr As String)
        Using Escritor As New StreamWriter(_appPath & "UltimoNSR" & _numeroEquipamento.ToString("000000") & ".cfg")
            ' Leading zeros are stripped, so "000123" is stored as "123"; an all-zero NSR is
            ' stored empty, which RetornaUltimoNSR reads back as "0".
            Escritor.WriteLine(TiraZerosEsquerda(nsr))
        End Using
    End Sub

    ''' <summary>
    ''' Appends to Log-Erros.txt, up to 10 attempts 500 ms apart.
    ''' </summary>
    Public Sub GravaErro(ByVal e As Exception)
        Dim erro As New StringBuilder
        erro.AppendLine(StrDup(30, "-"c))
        erro.AppendLine(DateAndTime.Now.ToString)
        erro.AppendLine(e.Message)
        erro.AppendLine(If(IsNothing(e.InnerException), "", e.InnerException.ToString))
        erro.AppendLine(e.Source)
        erro.AppendLine(e.StackTrace)
        ' A locked log file is retried after 500 ms; once all ten attempts fail, the error text is
        ' dropped without raising.
        For i As Integer = 1 To 10
            Try
                File.AppendAllText(Application.StartupPath() & "\Log-Erros.txt", erro.ToString & vbCrLf)
                Exit For
            Catch ex As Exception
                Threading.Thread.Sleep(500)
            End Try
        Next
    End Sub

    Public Function Mensagem(msg As String, estilo As MsgBoxStyle) As MsgBoxResult
        ' The dialog title follows the device model flag.
        Return MsgBox(msg, estilo, If(EhModeloRepiDClass, "iDClass", "REP iDX"))
    End Function

    Function Tira_Acentos(ByVal Palavra As String) As String
        Const ComAcentos As String = "àÀºÃÂÁÄÇÉIÑÌÓÔÕÖÚÜáâñäçéêëíóôõöúã"
        Const SemAcentos As String = "aAoAAAACEINIOOOOUUaanaceeeiooooua"
        ' Each character is replaced by the one at the same index in SemAcentos, so both constants
        ' must stay the same length and aligned.
        For i As Integer = 0 To ComAcentos.Length - 1
            Palavra = Palavra.Replace(ComAcentos(i), SemAcentos(i))
        Next
        Return Palavra
    End Function

    Function Somente_Numeros(ByVal campo) As String
        Dim SoNumeros As New StringBuilder
        For Each Caracter As Char In campo.ToString
            If Char.IsNumber(Caracter) Then SoNumeros.Append(Caracter)
        Next
        ' Input with no digits gives "0" rather than an empty string.
        Return If(SoNumeros.Length = 0, "0", SoNumeros.ToString)
    End Function

    Function TiraZerosEsquerda(ByVal texto As String) As String
        If texto Is Nothing Then Return ""
        Return texto.Trim.TrimStart("0"c)
    End Function

    Function ValidaNIdentificador(ByVal NIdentificador As String) As Boolean
        NIdentificador = TiraZerosEsquerda(NIdentificador)
        ' AndAlso keeps CInt from running on non-numeric text. "000" trims to "" and counts as
        ' valid. "123456789" has nine digits and is rejected.
        Return (NIdentificador.Length <= 8 AndAlso IsNumeric(NIdentificador) AndAlso CInt(NIdentificador) > 0) OrElse NIdentificador.Equals(String.Empty)
    End Function

    Public Function HoraMinutos(Minutos As Integer) As String
        ' 125 minutes gives "02:05".
        Return (Minutos \ 60).ToString("00") & ":" & (Minutos Mod 60).ToString("00")
    End Function

    ''' <summary>
    ''' The two check digits of a CPF (11 digits, leading zeros may be left out).
    ''' </summary>
    Public Function ValidarCPF(cpf As String) As Boolean
        cpf = Somente_Numeros(cpf).PadLeft(11, "0"c)
        ' Only input with more than eleven digits fails here, because shorter input was padded.
        If cpf.Length <> 11 Then Return False
        For digito As Integer = 9 To 10
            Dim soma As Integer = 0
            For i As Integer = 0 To digito - 1
                ' The first check digit weights positions 0–8 by 10 down to 2. The second weights
                ' positions 0–9 by 11 down to 2.
                soma += CInt(cpf.Substring(i, 1)) * (digito + 1 - i)
            Next
            Dim resto = soma * 10 Mod 11
            ' A remainder of 10 becomes 0 through Mod 10 before it is compared with the digit.
            If resto Mod 10 <> CInt(cpf.Substring(digito, 1)) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' True for a document too big for the 12-digit field of the clock's records.
    ''' </summary>
    Public Function ConsistirPisNumeroGrande(documento As String) As Boolean
        ' Leading zeros are not counted, so "0001234567890123" has 13 significant digits and
        ' returns True.
        Return TiraZerosEsquerda(Somente_Numeros(documento)).Length > 12
    End Function

    Public Function PreencherMascaraCpf(cpf As String) As String
        ' "12345678909" becomes "123.456.789-09"; shorter input is zero-filled by the format.
        Return Convert.ToUInt64(Somente_Numeros(cpf)).ToString("000\.000\.000\-00")
    End Function

    Public Sub AdicionarLinhaDataTable(tabela As DataTable, propriedade As String, valor As String)
        tabela.Rows.Add(propriedade, valor)
    End Sub

    ''' <summary>
    ''' The companies tied to this equipment, as an SQL list: "(1, 2)", or "(0)" with none.
    ''' </summary>
    Public Function RetornarEmpresasRelacionadas() As String
        Dim empresas = New BancoDeDados().Consultar("select empresa_id from equipamentos_empresas where equipamento = @equipamento", _numeroEquipamento)
        ' Joins the first column of every row, giving for example "(1, 2)".
        Return "(" & If(empresas.Rows.Count = 0, "0", String.Join(", ", empresas.Rows.Cast(Of DataRow).Select(Function(r) r(0)))) & ")"
    End Function

End Module
