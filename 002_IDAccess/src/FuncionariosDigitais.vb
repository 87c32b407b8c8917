' Reads and writes employee fingerprint templates in the funcionarios_digitais table, keyed by
' record id, employee id, finger and template code, and finds employees in the funcionarios table
' by PIS or n_identificador. Each method opens its own connection through BancoDeDados and either
' runs a SQL string or builds a statement with Inicia_*, Insere_* and then Atualiza, whose return
' the delete methods compare with zero to detect that no row matched. Inserts, updates and the
' per-employee delete are tied to modPRINCIPAL.TipoBiometria. The only state kept between calls is
' the cancel flag, which Cancelar sets while SalvaDigital's batch loop pumps UI events.
Option Strict On
Option Explicit On
Imports Secullum.DBA

Public Class FuncionariosDigitais
    ''' <summary>
    ''' Outcome of an insert or update; RegistroNaoEncontrado has no explicit value and so takes 3.
    ''' </summary>
    Enum ResultadoGravacaoDigital As Byte
        OK = 0
        DigitalJaExiste = 1
        TemplateCodigoCaracsInvalidos = 2
        RegistroNaoEncontrado
    End Enum
    Enum ResultadoExclusaoDigital As Byte
        OK = 0
        RegistroNaoEncontrado = 1
    End Enum
    ''' <summary>
    ''' Finger codes run from 0 (MinimoDireito) to 9 (MinimoEsquerdo), right hand first; they are
    ''' stored in the dedo column as a byte, so PolegarEsquerdo is saved as 5.
    ''' </summary>
    Enum TiposDeDedos
        MinimoDireito
        AnelarDireito
        MedioDireito
        IndicadorDireito
        PolegarDireito
        PolegarEsquerdo
        IndicacorEsquerdo
        MedioEsquerdo
        AnelarEsquerdo
        MinimoEsquerdo
    End Enum
    ''' <summary>
    ''' One row of funcionarios_digitais; a FuncionarioID of 0 means the template belongs to no
    ''' employee.
    ''' </summary>
    Structure stDigital
        Dim ID As Integer
        Dim FuncionarioID As Integer
        Dim Template() As Byte
        Dim Dedo As TiposDeDedos
        Dim Master As Boolean
        Dim TemplateCodigo As String
        Dim Qualidade As Integer
    End Structure
    ''' <summary>
    ''' Raised by Cancelar and polled by SalvaDigital after each row; SalvaDigital clears it on
    ''' entry and on exit.
    ''' </summary>
    Dim cancelado As Boolean

    ''' <summary>
    ''' Returns False and leaves DadosDigital as it was when no row has this id; otherwise fills it
    ''' through LoadData and returns True.
    ''' </summary>
    Function LocalizarDigital(DigitalID As Integer, ByRef DadosDigital As stDigital) As Boolean
        Try
            Dim Banco As New BancoDeDados
            Dim Conexao As IDBConnection = Banco.RetornaConexao
            Dim tabela As DataTable = Conexao.RetornaTabela("SELECT * FROM funcionarios_digitais WHERE ID = " & DigitalID, 0)

            If tabela.Rows.Count = 0 Then
                Return False
            End If

            LoadData(tabela.Rows(0), DadosDigital)
            tabela.Dispose()
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns 0 when no employee has this PIS. Single quotes are doubled so the value stays inside
    ''' the SQL literal, e.g. 12'3 becomes '12''3'.
    ''' </summary>
    Function RetornarIdFuncionario(pis As String) As Integer
        Try
            Dim id As Integer = 0
            Dim banco = New BancoDeDados
            Dim conn = banco.RetornaConexao
            Dim dt As DataTable
            dt = conn.RetornaTabela("select id from funcionarios where n_pis = '" + Replace(pis, "'", "''") + "'", 0)
            If dt.Rows.Count <> 0 Then id = CInt(dt.Rows(0).Item(0))
            dt.Dispose()
            Return id
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as RetornarIdFuncionario but returns n_identificador, or an empty string when
    ''' the PIS is not found.
    ''' </summary>
    Function RetornarNIdentificadorFuncionario(pis As String) As String
        Using dt As DataTable = (New BancoDeDados).RetornaConexao.RetornaTabela("select n_identificador from funcionarios where n_pis = '" + Replace(pis, "'", "''") + "'", 0)
            If dt.Rows.Count = 0 Then
                Return String.Empty
            Else
                Return CStr(dt.Rows(0).Item(0))
            End If
        End Using
    End Function

    ''' <summary>
    ''' Deletes every template of the employee for the current biometric type only; other types
    ''' stay. Returns RegistroNaoEncontrado when the delete removed no row.
    ''' </summary>
    Function ExcluirTodasDigitais(FuncionarioId As String) As ResultadoExclusaoDigital
        Try
            Dim Banco As New BancoDeDados
            Dim Conexao As IDBConnection = Banco.RetornaConexao

            Conexao.Inicia_Delete("funcionarios_digitais")
            Conexao.Insere_Where("funcionario_id", FuncionarioId, TiposCampos.INTEIRO, "=")
            Conexao.Insere_Where("tipo_biometria", modPRINCIPAL.TipoBiometria, TiposCampos.INTEIRO, "=")
            If Conexao.Atualiza = 0 Then
                Return ResultadoExclusaoDigital.RegistroNaoEncontrado
            Else
                Return ResultadoExclusaoDigital.OK
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Highest finger code the employee has for the current biometric type. MAX over no rows yields
    ''' a single NULL row, which is mapped to 0, so 0 comes back both when there is no template and
    ''' when the highest finger is MinimoDireito.
    ''' </summary>
    Function RetornarUltimaDigital(FuncionarioId As Integer) As Integer
        Try
            Dim id As Integer = 0
            Dim banco = New BancoDeDados
            Dim conn = banco.RetornaConexao
            Dim dt As DataTable
            dt = conn.RetornaTabela("select max(dedo) from funcionarios_digitais where funcionario_id = " + CStr(FuncionarioId) + " and tipo_biometria = " + CStr(modPRINCIPAL.TipoBiometria), 0)
            If dt.Rows(0).Item(0) IsNot DBNull.Value Then id = CInt(dt.Rows(0).Item(0))
            dt.Dispose()
            Return id
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Resultado starts at its default 0, which is OK, so only a missing id changes it and skips
    ''' the update.
    ''' </summary>
    Function AlterarDigital(DigitalID As Integer, DadosDigital As stDigital) As ResultadoGravacaoDigital
        Try
            Dim banco As New BancoDeDados
            Dim conexao As IDBConnection = banco.RetornaConexao
            Dim Resultado As ResultadoGravacaoDigital

            If conexao.TemRegistros("SELECT ID FROM funcionarios_digitais WHERE ID = " & DigitalID, 0) = False Then
                Resultado = ResultadoGravacaoDigital.RegistroNaoEncontrado
            End If

            If Resultado = ResultadoGravacaoDigital.OK Then
                conexao.Inicia_Update("funcionarios_digitais")
                ' An employee id of 0 is written as NULL, which detaches the template from any
                ' employee.
                If DadosDigital.FuncionarioID = 0 Then
                    conexao.Insere_Campo("funcionario_id", DBNull.Value, TiposCampos.INTEIRO)
                Else
                    conexao.Insere_Campo("funcionario_id", DadosDigital.FuncionarioID, TiposCampos.INTEIRO)
                End If
                conexao.Insere_Campo("template_codigo", DadosDigital.TemplateCodigo, TiposCampos.CARACTERE)
                conexao.Insere_Campo("template", DadosDigital.Template, TiposCampos.IMAGEM)
                ' The row is moved to the current biometric type, whatever type it had before.
                conexao.Insere_Campo("tipo_biometria", modPRINCIPAL.TipoBiometria, TiposCampos.INTEIRO)
                conexao.Insere_Campo("dedo", CByte(DadosDigital.Dedo), TiposCampos.INTEIRO)
                conexao.Insere_Campo("master", DadosDigital.Master, TiposCampos.LOGICO)
                conexao.Insere_Campo("template_qualidade", DadosDigital.Qualidade, TiposCampos.INTEIRO)
                conexao.Insere_Where("id", DigitalID, TiposCampos.INTEIRO, "=")
                conexao.Atualiza()
                Resultado = ResultadoGravacaoDigital.OK
            End If

            Return Resultado
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Refuses a second template for the same employee and finger, checked over all biometric
    ''' types, and returns DigitalJaExiste without writing. On success the new row id is written
    ''' back into DadosDigital, which is why it is passed ByRef.
    ''' </summary>
    Function IncluirDigital(ByRef DadosDigital As stDigital) As ResultadoGravacaoDigital
        Try
            Dim Banco As New BancoDeDados
            Dim Conexao As IDBConnection = Banco.RetornaConexao
            If Conexao.TemRegistros("SELECT ID FROM funcionarios_digitais WHERE dedo = " & CStr(CByte(DadosDigital.Dedo)) & " and funcionario_id = " + CStr(DadosDigital.FuncionarioID), 0) Then
                Return ResultadoGravacaoDigital.DigitalJaExiste
            End If

            Conexao.Inicia_Insert("funcionarios_digitais")
            ' When FuncionarioID is 0 the column is left out of the insert.
            If DadosDigital.FuncionarioID <> 0 Then
                Conexao.Insere_Campo("funcionario_id", DadosDigital.FuncionarioID, TiposCampos.INTEIRO)
            End If

            Conexao.Insere_Campo("template_codigo", DadosDigital.TemplateCodigo, TiposCampos.CARACTERE)
            Conexao.Insere_Campo("template", DadosDigital.Template, TiposCampos.IMAGEM)
            Conexao.Insere_Campo("dedo", CByte(DadosDigital.Dedo), TiposCampos.CARACTERE)
            Conexao.Insere_Campo("master", DadosDigital.Master, TiposCampos.LOGICO)
            Conexao.Insere_Campo("tipo_biometria", modPRINCIPAL.TipoBiometria, TiposCampos.INTEIRO)
            Conexao.Insere_Campo("template_qualidade", DadosDigital.Qualidade, TiposCampos.INTEIRO)
            Conexao.Atualiza()
            ' The new id is taken as the highest id in the table right after the insert.
            DadosDigital.ID = RetornaID()
            Return ResultadoGravacaoDigital.OK
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Highest id in funcionarios_digitais, read from the first row of a descending sort; 0 when
    ''' the table is empty.
    ''' </summary>
    Function RetornaID() As Integer
        Try
            Dim id As Integer = 0
            Dim banco = New BancoDeDados
            Dim conn = banco.RetornaConexao
            Dim dt As DataTable
            dt = conn.RetornaTabela("select id from funcionarios_digitais order by id desc", 1)
            If dt.Rows.Count <> 0 Then id = CInt(dt.Rows(0).Item(0))
            dt.Dispose()
            Return id
        Catch ex As Exception
            Throw 
        End Try
    End Function
    ''' <summary>
    ''' Deletes by template code alone, across all employees and biometric types.
    ''' </summary>
    Function ExcluirDigital(TemplateCodigo As String) As ResultadoExclusaoDigital
        Try
            Dim Banco As New BancoDeDados
            Dim Conexao As IDBConnection = Banco.RetornaConexao

            Conexao.Inicia_Delete("funcionarios_digitais")
            Conexao.Insere_Where("template_codigo", TemplateCodigo, TiposCampos.CARACTERE, "=")
            If Conexao.Atualiza = 0 Then
                Return ResultadoExclusaoDigital.RegistroNaoEncontrado
            Else
                Return ResultadoExclusaoDigital.OK
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Every row in lista is treated as belonging to the employee named in its first row, so lista
    ''' needs at least one row. One delete runs per row, matching employee and finger with no
    ''' biometric-type filter; nothing is deleted if the identifier has no employee.
    ''' </summary>
    Sub ApagarDigitaisBancoFuncionario(lista As DataTable)
        Dim banco = New BancoDeDados
        Dim conn = banco.RetornaConexao
        Dim n_identificador = lista.Rows(0)("n_identificador").ToString
        Using dt As System.Data.DataTable = conn.RetornaTabela("select id from funcionarios where n_identificador = '" + Replace(n_identificador, "'", "''") + "'", 0)
            If dt.Rows.Count > 0 Then
                For Each dataRow As DataRow In lista.Rows
                    conn.Inicia_Delete("funcionarios_digitais")
                    conn.Insere_Where("funcionario_id", CInt(dt.Rows(0)("id")), TiposCampos.INTEIRO, "=")
                    conn.Insere_Where("dedo", dataRow("dedo"), TiposCampos.INTEIRO, "=")
                    conn.Atualiza()
                Next
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Unlike ApagarDigitaisBancoFuncionario, each row is resolved to its own employee; rows whose
    ''' n_identificador matches no employee are skipped.
    ''' </summary>
    Sub ApagarDigitaisBanco(lista As DataTable)
        Dim banco = New BancoDeDados
        Dim conn = banco.RetornaConexao
        Dim n_identificador = String.Empty
        For Each dataRow As DataRow In lista.Rows
            n_identificador = dataRow("n_identificador").ToString
            Using dt As System.Data.DataTable = conn.RetornaTabela("select id from funcionarios where n_identificador = '" + Replace(n_identificador, "'", "''") + "'", 0)
                If dt.Rows.Count > 0 Then
                    conn.Inicia_Delete("funcionarios_digitais")
                    conn.Insere_Where("funcionario_id", CInt(dt.Rows(0)("id")), TiposCampos.INTEIRO, "=")
                    conn.Insere_Where("dedo", dataRow("dedo"), TiposCampos.INTEIRO, "=")
                    conn.Atualiza()
                End If
            End Using
        Next
    End Sub
    ''' <summary>
    ''' Upserts each row by deleting the employee's existing template with the same template_codigo
    ''' and then inserting the row's data; rows whose n_identificador matches no employee are
    ''' skipped. The template column must hold a Byte array because of the DirectCast, and master is
    ''' not written.
    ''' </summary>
    Sub SalvaDigital(ByRef lista As DataTable)
        Dim banco = New BancoDeDados
        Dim conn = banco.RetornaConexao
        Dim n_identificador As String
        cancelado = False
        For Each Item As DataRow In lista.Rows
            Dim FuncionarioID As Integer
            n_identificador = Item("n_identificador").ToString
            Dim dt = conn.RetornaTabela("select id from funcionarios where n_identificador = '" + Replace(n_identificador, "'", "''") + "'", 0)
            If dt.Rows.Count <= 0 Then Continue For
            FuncionarioID = CInt(dt.Rows(0)("id"))
            conn.Inicia_Delete("funcionarios_digitais")
            conn.Insere_Where("funcionario_id", FuncionarioID, TiposCampos.INTEIRO, "=")
            conn.Insere_Where("template_codigo", Item.Item("template_codigo").ToString, TiposCampos.CARACTERE, "=")
            conn.Atualiza()
            conn.Inicia_Insert("funcionarios_digitais")
            conn.Insere_Campo("funcionario_id", FuncionarioID, TiposCampos.INTEIRO)
            Dim Dados() As Byte = DirectCast(Item("template"), Byte())
            conn.Insere_Campo("template", Dados, TiposCampos.IMAGEM)
            conn.Insere_Campo("dedo", Item("dedo"), TiposCampos.INTEIRO)
            conn.Insere_Campo("template_codigo", Item.Item("template_codigo").ToString, TiposCampos.CARACTERE)
            conn.Insere_Campo("tipo_biometria", TipoBiometria, TiposCampos.INTEIRO)
            ' A NULL quality is left out of the insert rather than converted.
            If Not IsDBNull(Item("template_qualidade")) Then conn.Insere_Campo("template_qualidade", CInt(Item("template_qualidade")), TiposCampos.INTEIRO)
            conn.Atualiza()
            ' The flag is checked after the row is saved, so a cancel never leaves a row deleted
            ' without its insert.
            If cancelado Then
                Exit For
            End If
            ' Lets the UI handle events between rows, which is how a Cancelar call can reach the
            ' flag during the loop.
            System.Windows.Forms.Application.DoEvents()
        Next
        cancelado = False
    End Sub

    ''' <summary>
    ''' Only has an effect while SalvaDigital is running, since SalvaDigital resets the flag on
    ''' entry and exit.
    ''' </summary>
    Sub Cancelar()
        cancelado = True
    End Sub
    ''' <summary>
    ''' Fills only ID, FuncionarioID, Template, Dedo and Master; TemplateCodigo and Qualidade keep
    ''' whatever Data already held. A NULL funcionario_id likewise leaves FuncionarioID unchanged.
    ''' </summary>
    Private Sub LoadData(ByRef linha As DataRow, ByRef Data As stDigital)
        With linha
            Data.ID = CInt(.Item("id"))
            If IsDBNull(.Item("funcionario_id")) = False Then Data.FuncionarioID = CInt(.Item("funcionario_id"))
            Data.Template = CType(.Item("template"), Byte())
            Data.Dedo = CType(.Item("dedo"), TiposDeDedos)
            Data.Master = CBool(.Item("master"))
        End With
    End Sub
End Class
