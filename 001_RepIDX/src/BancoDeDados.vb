Imports MySqlConnector
Imports Secullum.DBA

''' <summary>
''' RepIDX's part of the database: the clock's settings, one row of equipamentos_rep per equipment,
''' and the companies tied to an equipment.
''' </summary>
Partial Public Class BancoDeDados

    ''' <summary>
    ''' Reads this equipment's row through Consultar. When there is no row, it returns a new
    ''' Configuracoes untouched, so the caller gets whatever defaults that class sets. A missing row
    ''' does not raise an error.
    ''' </summary>
    Public Function ObterConfiguracao(equipamento As Integer) As Comunicacao.Configuracoes
        Dim config As New Comunicacao.Configuracoes
        ' The equipment number is bound as the @equipamento parameter, which is the only parameter
        ' Consultar supplies.
        Dim tabela = Consultar("select * from equipamentos_rep where equipamento = @equipamento", equipamento)
        If tabela.Rows.Count = 0 Then Return config
        ' Only the first row is read. SalvarConfiguracao deletes before it inserts, which keeps
        ' one row per equipment.
        With tabela.Rows(0)
            config.IP = .Item("ip").ToString()
            config.Porta = CInt(.Item("porta"))
            config.ChaveComunicacao = CUInt(.Item("chave_comunicacao"))
            ' The daylight-saving columns may be NULL. In that case the config fields keep their
            ' default, which SalvarConfiguracao writes back as NULL.
            If Not IsDBNull(.Item("verao_inicio")) Then config.VeraoDataInicio = CDate(.Item("verao_inicio"))
            If Not IsDBNull(.Item("verao_fim")) Then config.VeraoDataFim = CDate(.Item("verao_fim"))
            config.ComunicacaoUSB = CBool(.Item("comunicacao_usb"))
            ' The column is read as a Decimal through CDec, although SalvarConfiguracao sends it
            ' with the INTEIRO field type.
            config.BarrasDigitos = CDec(.Item("barras_digitos"))
            config.Usuario = .Item("usuario").ToString()
            config.Senha = .Item("senha").ToString()
            config.NumeroProvisorio = CInt(.Item("numero_provisorio"))
            config.NSR = CInt(.Item("nsr"))
            ' Enums are stored as their integer value (see the CInt calls in SalvarConfiguracao),
            ' so the numbers in the column must match the members of Comunicacao.TipoRfid.
            config.TipoFormatoRFID = CType(.Item("tipo_formato_rfid"), Comunicacao.TipoRfid)
            config.BloquearRegistroPorTeclado = CBool(.Item("bloquear_teclado"))
            ' This column follows the same rule: the stored integer is cast straight back to
            ' Comunicacao.TipoBiometriaConfiguracao without any check.
            config.TipoBiometria = CType(.Item("tipo_biometria"), Comunicacao.TipoBiometriaConfiguracao)
        End With
        Return config
    End Function

    ''' <summary>
    ''' Also writes the NSR to the UltimoNSR file, which the settings are read with when the settings
    ''' file exists, so the NSR saved is the one read next time.
    ''' </summary>
    Public Sub SalvarConfiguracao(equipamento As Integer, config As Comunicacao.Configuracoes)
        ' Replaces the equipment's row rather than updating it. Any existing row is deleted first,
        ' so repeated saves leave one row per equipment.
        Dim conexao = RetornaConexao()
        conexao.Inicia_Delete("equipamentos_rep")
        conexao.Insere_Where("equipamento", equipamento, TiposCampos.INTEIRO, "=")
        ' This runs the delete. The same connection object is then reused, and Inicia_Insert
        ' starts a new statement on it.
        conexao.Atualiza()
        conexao.Inicia_Insert("equipamentos_rep")
        conexao.Insere_Campo("equipamento", equipamento, TiposCampos.INTEIRO)
        conexao.Insere_Campo("ip", config.IP, TiposCampos.CARACTERE)
        conexao.Insere_Campo("porta", config.Porta, TiposCampos.INTEIRO)
        conexao.Insere_Campo("chave_comunicacao", config.ChaveComunicacao, TiposCampos.INTEIRO)
        ' A date equal to Nothing (the type's default) means "no period" and is stored as DBNull.
        ' CObj gives both branches of If the common type Object.
        conexao.Insere_Campo("verao_inicio", If(config.VeraoDataInicio = Nothing, DBNull.Value, CObj(config.VeraoDataInicio)), TiposCampos.CARACTERE)
        conexao.Insere_Campo("verao_fim", If(config.VeraoDataFim = Nothing, DBNull.Value, CObj(config.VeraoDataFim)), TiposCampos.CARACTERE)
        conexao.Insere_Campo("comunicacao_usb", config.ComunicacaoUSB, TiposCampos.LOGICO)
        conexao.Insere_Campo("barras_digitos", config.BarrasDigitos, TiposCampos.INTEIRO)
        conexao.Insere_Campo("usuario", config.Usuario, TiposCampos.CARACTERE)
        conexao.Insere_Campo("senha", config.Senha, TiposCampos.CARACTERE)
        conexao.Insere_Campo("numero_provisorio", config.NumeroProvisorio, TiposCampos.INTEIRO)
        conexao.Insere_Campo("nsr", config.NSR, TiposCampos.INTEIRO)
        ' Enums go in as their integer value so that ObterConfiguracao can cast them back.
        conexao.Insere_Campo("tipo_formato_rfid", CInt(config.TipoFormatoRFID), TiposCampos.INTEIRO)
        conexao.Insere_Campo("bloquear_teclado", config.BloquearRegistroPorTeclado, TiposCampos.LOGICO)
        conexao.Insere_Campo("tipo_biometria", CInt(config.TipoBiometria), TiposCampos.INTEIRO)
        conexao.Atualiza()
        SalvarUltimoNSR(config.NSR.ToString())
    End Sub

    Public Function Consultar(sql As String, equipamento As Integer) As DataTable
        Dim tabela As New DataTable
        Using conexao As New MySqlConnection(StringConexao),
              comando As New MySqlCommand(sql, conexao), adaptador As New MySqlDataAdapter(comando)
            comando.Parameters.AddWithValue("@equipamento", equipamento)
            adaptador.Fill(tabela)
        End Using
        Return tabela
    End Function

End Class
