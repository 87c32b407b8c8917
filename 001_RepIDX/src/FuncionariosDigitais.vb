' Stores, lists, looks up and deletes employee biometric templates in the funcionarios_digitais
' table, keeping finger templates and face templates apart by the tipo_biometria value
' (BIOMETRIA_REPIDX or BIOMETRIA_FACIAL). Each method opens its own connection through
' BancoDeDados. It builds its statement either with the Inicia_/Insere_/Atualiza builder calls or
' with concatenated SQL. Employees are found by the document column that
' RetornarTipoDocumentoSelect chooses and matched by RetornarCondicaoPorTipoDocumento. The only
' shared state is the cancel flag, which Cancelar sets and SalvarBiometria polls between rows.
Imports System.Text
Imports Secullum.DBA

Public Class FuncionariosDigitais

    Public Structure DadosDigital
        Public ID As Integer
        Public FuncionarioID As Integer
        Public Pis As String
        Public Template() As Byte
        Public TemplateCodigo As String
        Public Dedo As TiposDeDedos
        Public Master As Boolean
        Public Qualidade As Integer
    End Structure

    Public Enum ResultadoGravacaoDigital As Byte
        OK
        DigitalJaExiste
        TemplateCodigoCaracsInvalidos
        RegistroNaoEncontrado
    End Enum

    Public Enum ResultadoExclusaoDigital As Byte
        OK
        RegistroNaoEncontrado
    End Enum

    ''' <summary>
    ''' Values run from 0 (MinimoDireito) to 9 (MinimoEsquerdo), with Face as 10. The numeric value
    ''' is what is stored in the dedo column, and ListarBiometrias turns it into a letter.
    ''' </summary>
    Public Enum TiposDeDedos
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
        Face
    End Enum

    ''' <summary>
    ''' These values are stored in tipo_biometria. Face rows use BIOMETRIA_FACIAL and every other
    ''' finger uses BIOMETRIA_REPIDX.
    ''' </summary>
    Public Const BIOMETRIA_REPIDX As Integer = 15
    Public Const BIOMETRIA_FACIAL As Integer = 16

    ''' <summary>
    ''' Cancelar sets this flag and SalvarBiometria reads it after each row. SalvarBiometria clears
    ''' it on entry and on exit, so one cancel never carries into the next import.
    ''' </summary>
    Private m_cancelado As Boolean

    Sub New()

    End Sub

    Public Sub Cancelar()
        m_cancelado = True
    End Sub

    ''' <summary>
    ''' Deletes by template code within the tipo_biometria that matches the finger: Dedo 10 (Face)
    ''' targets facial rows and any other value targets finger rows. A result of zero from Atualiza
    ''' is reported as RegistroNaoEncontrado.
    ''' </summary>
    Public Function ExcluirBiometria(ByVal TemplateCodigo As String, Dedo As Integer) As ResultadoExclusaoDigital

        Try

            Dim _conn = New BancoDeDados

            With _conn.RetornaConexao
                .Inicia_Delete("funcionarios_digitais")

                .Insere_Where("template_codigo", TemplateCodigo, TiposCampos.CAracter, "=")

                Dim tipoBiometria = If(Dedo = TiposDeDedos.Face, BIOMETRIA_FACIAL, BIOMETRIA_REPIDX)
                .Insere_Where("tipo_biometria", tipoBiometria, TiposCampos.Inteiro, "=")

                If .Atualiza = 0 Then
                    Return ResultadoExclusaoDigital.RegistroNaoEncontrado
                Else
                    Return ResultadoExclusaoDigital.OK
                End If

            End With

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Removes only the employee's finger templates (BIOMETRIA_REPIDX), so face templates stay. The
    ''' id arrives as a string but is passed with the Inteiro field type.
    ''' </summary>
    Public Function ExcluirTodasDigitais(ByVal FuncionarioId As String) As ResultadoExclusaoDigital

        Try

            Dim _conn = New BancoDeDados

            With _conn.RetornaConexao
                .Inicia_Delete("funcionarios_digitais")

                .Insere_Where("funcionario_id", FuncionarioId, TiposCampos.Inteiro, "=")
                .Insere_Where("tipo_biometria", BIOMETRIA_REPIDX, TiposCampos.Inteiro, "=")

                If .Atualiza = 0 Then
                    Return ResultadoExclusaoDigital.RegistroNaoEncontrado
                Else
                    Return ResultadoExclusaoDigital.OK
                End If

            End With

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Imports each row of the table (columns documento, dedo and template) as a template of the
    ''' employee found by that document. Rows whose document matches no employee are skipped.
    ''' </summary>
    Public Sub SalvarBiometria(ByRef tabelaBiometria As DataTable)

        Dim conn = New BancoDeDados().RetornaConexao()
        m_cancelado = False

        For Each dr As DataRow In tabelaBiometria.Rows

            Dim documento = dr("documento").ToString()
            Dim funcionariosTable = conn.RetornaTabela($"select id from funcionarios where {RetornarCondicaoPorTipoDocumento(documento)}", 0)

            If funcionariosTable.Rows.Count = 0 Then
                Continue For
            End If

            ' When several employees match, the first returned row is used.
            Dim FuncionarioID = CInt(funcionariosTable.Rows(0)("id"))
            Dim isFacial = CInt(dr("dedo")) = TiposDeDedos.Face
            Dim tipoBiometria = If(isFacial, FuncionariosDigitais.BIOMETRIA_FACIAL, FuncionariosDigitais.BIOMETRIA_REPIDX)

            With conn
                'Apaga caso já exista
                .Inicia_Delete("funcionarios_digitais")
                .Insere_Where("funcionario_id", FuncionarioID, TiposCampos.Inteiro, "=")
                .Insere_Where("dedo", dr("dedo"), TiposCampos.Inteiro, "=")
                .Insere_Where("tipo_biometria", tipoBiometria, TiposCampos.Inteiro, "=")
                .Atualiza()

                ' Deleting before inserting keeps at most one row per employee, finger and
                ' biometric type. The insert reuses the same builder connection after the delete
                ' has run.
                .Inicia_Insert("funcionarios_digitais")
                .Insere_Campo("funcionario_id", FuncionarioID, TiposCampos.Inteiro)

                Dim arr = CType(dr("template"), Byte())

                .Insere_Campo("template", arr, TiposCampos.Campo_Binario)
                .Insere_Campo("dedo", dr("dedo"), TiposCampos.Inteiro)

                ' The code is built from the document, " - " and the finger number: document
                ' 12345678901 with dedo 3 gives "12345678901 - 3".
                .Insere_Campo("template_codigo", CStr(dr("documento")) & " - " & CStr(dr("dedo")), TiposCampos.CAracter)
                .Insere_Campo("tipo_biometria", tipoBiometria, TiposCampos.Inteiro)
                .Atualiza()
            End With

            ' Cancellation is checked only after a row has been fully written, so a cancelled
            ' import never leaves a row deleted but not reinserted.
            If m_cancelado Then
                Exit For
            End If

            ' Lets the UI thread process pending messages during a long import, such as a click
            ' that calls Cancelar.
            System.Windows.Forms.Application.DoEvents()

        Next

        m_cancelado = False

    End Sub

    ''' <summary>
    ''' Returns the finger or face templates of visible employees of the related companies, ordered
    ''' by name and finger. The binary template is replaced by a text template column, and a
    ''' dedoLetra label is added.
    ''' </summary>
    Public Function ListarBiometrias(ehModeloFacial As Boolean) As DataTable

        Dim conn = New BancoDeDados().RetornaConexao()

        Dim sql As String =
            $"    SELECT fd.funcionario_id, f.{RetornarTipoDocumentoSelect()} as documento, f.n_identificador, " &
            "           fd.template_codigo, fd.template as temp, f.nome, fd.dedo" &
            "       FROM funcionarios_digitais fd INNER JOIN funcionarios f ON f.id = fd.funcionario_id " &
            "     WHERE fd.tipo_biometria = " & If(ehModeloFacial, FuncionariosDigitais.BIOMETRIA_FACIAL, FuncionariosDigitais.BIOMETRIA_REPIDX) &
            "       AND f.empresa_id in " & RetornarEmpresasRelacionadas() &
            "       AND f.invisivel = " & conn.BooleanSQL(False) &
            "  ORDER BY f.nome, fd.dedo"

        Dim table = conn.RetornaTabela(sql, 0)

        table.Columns.Add("template", GetType(String))
        table.Columns.Add("dedoLetra", GetType(String))

        For Each dr As DataRow In table.Rows
            Dim template = Convert.ToBase64String(CType(dr("temp"), Byte()))

            ' Templates whose Base64 form begins with this prefix, and all face templates, are
            ' returned as Base64. Any other template is treated as bytes holding ASCII text and
            ' decoded directly.
            If template.Substring(0, 8) = "SUNSUzIx" Or ehModeloFacial Then
                dr("template") = template
            Else
                dr("template") = Encoding.ASCII.GetString(CType(dr("temp"), Byte()))
            End If

            Dim dedo = CInt(dr("dedo"))
            ' Finger numbers become letters by offset from Chr(64): dedo 0 gives "@", 1 gives "A"
            ' and 4 gives "D". Face (10) is labelled "Face" instead of "J".
            dr("dedoLetra") = If(dedo = TiposDeDedos.Face, "Face", Chr(64 + dedo))
        Next

        ' The raw column is dropped after conversion, so callers see only the text template.
        table.Columns.Remove("temp")

        Return table

    End Function


    ''' <summary>
    ''' Returns True when at least one employee matches the document under the same rules that
    ''' SalvarBiometria uses.
    ''' </summary>
    Public Function VerificarDocumento(documento As String) As Boolean

        Try

            ' buscar documento nos funcionarios
            Dim dt = New BancoDeDados().RetornaConexao().RetornaTabela($"select id from funcionarios where {RetornarCondicaoPorTipoDocumento(documento)}", 0)

            ' caso nao tenha nenhum id entao nao existe documento
            If dt.Rows.Count <> 0 Then
                dt.Dispose()
                Return True ' false -> nao existe documento
            End If

            Return False

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Finds only finger templates (BIOMETRIA_REPIDX) by id and copies the row into the caller's
    ''' structure through LoadData. It returns False, leaving the structure untouched, when nothing
    ''' matches.
    ''' </summary>
    Public Function LocalizarDigital(ByVal DigitalID As Integer,
                                     ByRef DadosDigital As DadosDigital) As Boolean

        Try

            Dim _conn = New BancoDeDados()
            Dim table = _conn.RetornaConexao.RetornaTabela("SELECT * FROM funcionarios_digitais WHERE ID = " & DigitalID & " AND tipo_biometria = " & BIOMETRIA_REPIDX, 0)

            If table.Rows.Count = 0 Then

                Return False

            Else

                LoadData(table.Rows(0), DadosDigital)
                table.Dispose()
                Return True

            End If

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Rejects a second template with the same code for the same employee, then inserts a finger
    ''' template. FuncionarioID 0 and Qualidade 0 mean the value was not given, so those columns are
    ''' left out of the insert. Master is not written here.
    ''' </summary>
    Public Function IncluirDigital(ByRef DadosDigital As DadosDigital) As ResultadoGravacaoDigital

        Try

            Dim _conn = New BancoDeDados()

            With _conn.RetornaConexao

                If .TemRegistros("SELECT ID FROM funcionarios_digitais WHERE template_codigo = '" & Replace(DadosDigital.TemplateCodigo, "'", "''") & "' and funcionario_id = " & DadosDigital.FuncionarioID, 0) Then
                    Return ResultadoGravacaoDigital.DigitalJaExiste
                End If

                .Inicia_Insert("funcionarios_digitais")

                If DadosDigital.FuncionarioID <> 0 Then

                    .Insere_Campo("funcionario_id", DadosDigital.FuncionarioID, TiposCampos.Inteiro)

                End If

                .Insere_Campo("template_codigo", DadosDigital.TemplateCodigo, TiposCampos.CAracter)
                .Insere_Campo("template", DadosDigital.Template, TiposCampos.Campo_Binario)
                .Insere_Campo("tipo_biometria", BIOMETRIA_REPIDX, TiposCampos.Inteiro)
                .Insere_Campo("dedo", CByte(DadosDigital.Dedo), TiposCampos.Inteiro)

                If DadosDigital.Qualidade <> 0 Then

                    .Insere_Campo("template_qualidade", DadosDigital.Qualidade, TiposCampos.Inteiro)

                End If

                .Atualiza()

                ' The new id is taken as the highest id in the table via RetornarID, so this step
                ' relies on the insert producing the largest id.
                DadosDigital.ID = RetornarID()

                Return ResultadoGravacaoDigital.OK

            End With

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Returns the greatest id in funcionarios_digitais, or 0 when the table is empty.
    ''' </summary>
    Public Function RetornarID() As Integer

        Try

            Dim Id As Integer = 0

            Dim _conn = New BancoDeDados()
            Dim table = _conn.RetornaConexao.RetornaTabela("select id from funcionarios_digitais order by id desc", 1)

            If table.Rows.Count <> 0 Then
                Id = CInt(table.Rows(0)(0))
            End If

            table.Dispose()

            Return Id

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Matches only the exact document column, without the masked-CPF alternative that
    ''' RetornarCondicaoPorTipoDocumento adds. Returns 0 when no employee matches.
    ''' </summary>
    Public Function RetornarIdFuncionario(documento As String) As Integer

        Try

            Dim Id As Integer = 0

            Dim _conn = New BancoDeDados().RetornaConexao()
            Dim table = _conn.RetornaTabela($"select id from funcionarios where {RetornarTipoDocumentoSelect()} = '" & Replace(documento, "'", "''") & "'", 0)

            If table.Rows.Count <> 0 Then
                Id = CInt(table.Rows(0)(0))
            End If

            table.Dispose()

            Return Id

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Returns the highest finger number stored as a finger template for the employee. MAX yields
    ''' NULL when there are none, which becomes 0, the same value as MinimoDireito.
    ''' </summary>
    Public Function RetornarUltimaDigital(FuncionarioId As Integer) As Integer

        Try

            Dim digital As Integer = 0

            Dim _conn = New BancoDeDados()
            Dim table = _conn.RetornaConexao.RetornaTabela("select max(dedo) from funcionarios_digitais where funcionario_id = " & FuncionarioId & " and tipo_biometria = " & BIOMETRIA_REPIDX, 0)

            If table.Rows(0)(0) IsNot DBNull.Value Then
                digital = CInt(table.Rows(0)(0))
            End If

            table.Dispose()

            Return digital

        Catch ex As Exception
            Throw
        End Try

    End Function


    ''' <summary>
    ''' Updates any row with that id, whatever its current tipo_biometria, and sets it to
    ''' BIOMETRIA_REPIDX. FuncionarioID 0 clears the employee link to NULL. Qualidade 0 leaves the
    ''' stored quality unchanged because that column is not written.
    ''' </summary>
    Public Function AlterarDigital(ByVal DigitalID As Integer,
                                   ByVal DadosDigital As DadosDigital) As ResultadoGravacaoDigital

        Try

            Dim _conn = New BancoDeDados()

            With _conn.RetornaConexao

                If Not .TemRegistros("SELECT ID FROM funcionarios_digitais WHERE ID = " & DigitalID, 0) Then
                    Return ResultadoGravacaoDigital.RegistroNaoEncontrado
                End If

                .Inicia_Update("funcionarios_digitais")

                If DadosDigital.FuncionarioID = 0 Then

                    .Insere_Campo("funcionario_id", DBNull.Value, TiposCampos.Inteiro)

                Else

                    .Insere_Campo("funcionario_id", DadosDigital.FuncionarioID, TiposCampos.Inteiro)

                End If

                .Insere_Campo("template_codigo", DadosDigital.TemplateCodigo, TiposCampos.CAracter)
                .Insere_Campo("template", DadosDigital.Template, TiposCampos.Campo_Binario)
                .Insere_Campo("tipo_biometria", BIOMETRIA_REPIDX, TiposCampos.Inteiro)
                .Insere_Campo("dedo", CByte(DadosDigital.Dedo), TiposCampos.Inteiro)
                .Insere_Campo("master", DadosDigital.Master, TiposCampos.Booleano)

                If DadosDigital.Qualidade <> 0 Then

                    .Insere_Campo("template_qualidade", DadosDigital.Qualidade, TiposCampos.Inteiro)

                End If

                .Insere_Where("id", DigitalID, TiposCampos.Inteiro, "=")
                .Atualiza()

                Return ResultadoGravacaoDigital.OK

            End With

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Chooses the employee document column: cpf when UsaPortaria671 is set, n_pis otherwise.
    ''' </summary>
    Public Function RetornarTipoDocumentoSelect() As String

        Return If(UsaPortaria671, "cpf", "n_pis")

    End Function

    ''' <summary>
    ''' Builds a WHERE fragment with single quotes doubled. With the cpf column it also accepts the
    ''' document as returned by PreencherMascaraCpf, giving "cpf = 'x' or cpf = 'masked x'". With
    ''' n_pis only the plain comparison is produced.
    ''' </summary>
    Public Function RetornarCondicaoPorTipoDocumento(documento As String) As String

        Dim condicaoOR = ""

        If RetornarTipoDocumentoSelect() = "cpf" Then
            condicaoOR = $"or cpf = '{Replace(PreencherMascaraCpf(documento), "'", "''")}'"
        End If
        Return $"{RetornarTipoDocumentoSelect()} = '{Replace(documento, "'", "''")}' {condicaoOR}"

    End Function

#Region "Carrega Tabela"
    ''' <summary>
    ''' Copies id, employee, template, finger and master from a funcionarios_digitais row. When
    ''' funcionario_id is NULL the structure keeps its previous FuncionarioID. The template code,
    ''' quality and PIS are not loaded.
    ''' </summary>
    Private Overloads Sub LoadData(ByRef linha As DataRow, ByRef dadosDigital As DadosDigital)

        With linha
            dadosDigital.ID = CInt(.Item("id"))

            If Not IsDBNull(.Item("funcionario_id")) Then
                dadosDigital.FuncionarioID = CInt(.Item("funcionario_id"))
            End If

            dadosDigital.Template = CType(.Item("template"), Byte())
            dadosDigital.Dedo = CType(.Item("dedo"), TiposDeDedos)
            dadosDigital.Master = CBool(.Item("master"))
        End With

    End Sub
#End Region

End Class
