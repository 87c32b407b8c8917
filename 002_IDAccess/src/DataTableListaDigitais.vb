''' <summary>
''' Builds an in-memory table of fingerprint templates, each row joined to the employee that owns
''' it. The constructor fixes the column schema, and IncluirLinha fills one row from the caller's
''' template data plus the matching employee record from the database. When no employee is found,
''' the row is still added: id, name, state and PIS stay DBNull while the identifier and template
''' are kept.
''' </summary>
Public Class DataTableListaDigitais
    Inherits DataTable

    Public Sub New()
        Columns.Add("funcionario_id", GetType(Integer))
        Columns.Add("n_identificador", GetType(String))
        Columns.Add("pis", GetType(String))
        Columns.Add("nome", GetType(String))
        Columns.Add("template_codigo", GetType(String))
        ' Holds Byte(); typed Object because Mono's grid makes no column for an array.
        Columns.Add("template", GetType(Object))
        Columns.Add("dedo", GetType(String))
        Columns.Add("master", GetType(Boolean))
        Columns.Add("estado", GetType(Byte))
        Columns.Add("tipo_biometria", GetType(Int32))
    End Sub

    Public Sub IncluirLinha(numeroIdentificador As String,
                           dedo As String,
                           templateCodigo As String,
                           template As Byte(),
                           tipoBiometria As Int32)

        Dim dba As New BancoDeDados
        Dim conn As Secullum.DBA.IDBConnection = dba.RetornaConexao()

        ' The lookup and the stored n_identificador both use the value as normalised by
        ' modPRINCIPAL.TirarZerosEsquerda, so it must match how identifiers are saved in
        ' funcionarios.
        numeroIdentificador = modPRINCIPAL.TirarZerosEsquerda(numeroIdentificador)

        Dim nova As DataRow = Me.NewRow()

        ' Single quotes are doubled before concatenation, so an identifier such as O'B becomes
        ' O''B inside the SQL literal; only the first matching row is used.
        Dim dt As DataTable = conn.RetornaTabela("select id, nome, estado, n_pis from funcionarios where n_identificador = '" + Replace(numeroIdentificador, "'", "''") + "'", 0)

        If dt.Rows.Count > 0 Then

            nova("funcionario_id") = dt.Rows(0)("id")
            nova("nome") = dt.Rows(0)("nome")
            nova("estado") = dt.Rows(0)("estado")
            nova("pis") = dt.Rows(0)("n_pis")
        End If

        dt.Dispose()

        nova("n_identificador") = numeroIdentificador
        nova("template_codigo") = templateCodigo
        nova("template") = template
        nova("dedo") = dedo
        ' New rows always start as non-master; nothing here sets it to True.
        nova("master") = False
        nova("tipo_biometria") = tipoBiometria

        Me.Rows.Add(nova)
    End Sub

End Class
