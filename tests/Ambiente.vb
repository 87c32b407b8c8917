Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: an empty database, employees in it, and a folder for the program's files.
''' </summary>
Public Module Ambiente

    Public Function Conexao() As Secullum.DBA.IDBConnection
        Return New IDAccess.BancoDeDados().RetornaConexao()
    End Function

    Public Sub LimparBanco()
        For Each tabela In {"funcionarios_digitais", "funcionarios", "configs", "equipamentos_rep", "equipamentos_empresas"}
            Dim conn = Conexao()
            conn.Inicia_Delete(tabela)
            conn.Atualiza()
        Next
    End Sub

    Public Function IncluirFuncionario(nome As String, nIdentificador As String, Optional pis As String = Nothing, Optional cpf As String = Nothing) As Integer
        Dim conn = Conexao()
        conn.Inicia_Insert("funcionarios")
        conn.Insere_Campo("nome", nome, Secullum.DBA.TiposCampos.CARACTERE)
        conn.Insere_Campo("n_identificador", nIdentificador, Secullum.DBA.TiposCampos.CARACTERE)
        conn.Insere_Campo("n_pis", pis, Secullum.DBA.TiposCampos.CARACTERE)
        conn.Insere_Campo("cpf", cpf, Secullum.DBA.TiposCampos.CARACTERE)
        conn.Insere_Campo("empresa_id", 1, Secullum.DBA.TiposCampos.INTEIRO)
        conn.Atualiza()
        Return CInt(conn.RetornaTabela("select max(id) from funcionarios", 0).Rows(0)(0))
    End Function

    Public Function Digitais(Optional onde As String = "1 = 1") As DataTable
        Return Conexao().RetornaTabela("select * from funcionarios_digitais where " & onde & " order by id", 0)
    End Function

    ''' <summary>
    ''' A new empty folder, ending with a separator as the programs' application path does.
    ''' </summary>
    Public Function NovaPasta() As String
        Dim pasta = Path.Combine(Path.GetTempPath(), "idtests-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(pasta)
        Return pasta
    End Function

    Public Function PortaLivre() As Integer
        Dim ouvinte As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        ouvinte.Start()
        Dim porta = CType(ouvinte.LocalEndpoint, Net.IPEndPoint).Port
        ouvinte.Stop()
        Return porta
    End Function

    ''' <summary>
    ''' One line of fun_sai.txt, the fixed-width employee file that the larger program writes.
    ''' </summary>
    Public Function LinhaFuncionario(identificador As String, nome As String, documento As String, Optional situacao As String = "N",
                                     Optional exclusao As String = " ", Optional senha As String = "0", Optional provisorio As String = "") As String
        Return identificador.PadLeft(20, "0"c) & "    " & nome.PadRight(50) & documento.PadRight(20) & situacao & exclusao & senha.PadLeft(6, "0"c) & "   " & provisorio
    End Function

    Public Sub EscreverArquivo(caminho As String, ParamArray linhas As String())
        File.WriteAllLines(caminho, linhas, Text.Encoding.Default)
    End Sub

    ''' <summary>
    ''' Clicks the button as soon as the screen pumps messages, as a user cancelling a running call.
    ''' </summary>
    Public Sub ClicarLogo(botao As Button)
        Dim relogio As New Timer With {.Interval = 1}
        AddHandler relogio.Tick, Sub()
                                     relogio.Stop()
                                     botao.PerformClick()
                                 End Sub
        relogio.Start()
    End Sub

    Public Sub Inserir(tabela As String, ParamArray campos As Object())
        Dim conn = Conexao()
        conn.Inicia_Insert(tabela)
        For i = 0 To campos.Length - 1 Step 2
            conn.Insere_Campo(CStr(campos(i)), campos(i + 1), Secullum.DBA.TiposCampos.CARACTERE)
        Next
        conn.Atualiza()
    End Sub

    ''' <summary>
    ''' A finger image in binary PGM: ridges as a sine wave across it, at an angle, 8 px apart.
    ''' </summary>
    Public Function ImagemDedo(caminho As String, angulo As Double, contraste As Integer) As String
        Dim largura = 120, altura = 160
        Dim pixels(largura * altura - 1) As Byte
        For y = 0 To altura - 1
            For x = 0 To largura - 1
                pixels(y * largura + x) = CByte(128 + contraste * Math.Sin((x * Math.Cos(angulo) + y * Math.Sin(angulo)) * 2 * Math.PI / 8 + y * y / 900.0))
            Next
        Next
        Using arquivo = File.Create(caminho)
            Dim cabecalho = Text.Encoding.ASCII.GetBytes($"P5 {largura} {altura} 255" & vbLf)
            arquivo.Write(cabecalho, 0, cabecalho.Length)
            arquivo.Write(pixels, 0, pixels.Length)
        End Using
        Return caminho
    End Function

End Module
