' Stand-in for the maker's Secullum.DBA: the connection interface the programs call, its field types,
' and one implementation that hands every statement on to MariaDB through MySqlConnector.
Imports MySqlConnector

Namespace DBA

    Public Enum TiposCampos
        INTEIRO
        CARACTERE
        IMAGEM
        LOGICO
        CAracter = CARACTERE
        Campo_Binario = IMAGEM
        Booleano = LOGICO
    End Enum

    Public Interface IDBConnection
        Function RetornaTabela(sql As String, linhas As Integer) As DataTable
        Function TemRegistros(sql As String, linhas As Integer) As Boolean
        Sub Inicia_Insert(tabela As String)
        Sub Inicia_Update(tabela As String)
        Sub Inicia_Delete(tabela As String)
        Sub Insere_Campo(campo As String, valor As Object, tipo As TiposCampos)
        Sub Insere_Where(campo As String, valor As Object, tipo As TiposCampos, operador As String)
        Function Atualiza() As Integer
        Function BooleanSQL(valor As Boolean) As String
    End Interface

    ''' <summary>
    ''' Builds INSERT, UPDATE and DELETE statements field by field; every value goes as a parameter.
    ''' </summary>
    Public Class ConexaoMySql
        Implements IDBConnection

        Private ReadOnly m_stringConexao As String
        Private m_comando As String
        Private m_tabela As String
        Private ReadOnly m_campos As New List(Of KeyValuePair(Of String, Object))
        Private ReadOnly m_condicoes As New List(Of Tuple(Of String, Object, String))

        Public Sub New(stringConexao As String)
            m_stringConexao = stringConexao
        End Sub

        Public Function RetornaTabela(sql As String, linhas As Integer) As DataTable Implements IDBConnection.RetornaTabela
            Dim tabela As New DataTable
            Using conexao As New MySqlConnection(m_stringConexao), adaptador As New MySqlDataAdapter(sql, conexao)
                adaptador.Fill(tabela)
            End Using
            While linhas > 0 AndAlso tabela.Rows.Count > linhas
                tabela.Rows.RemoveAt(tabela.Rows.Count - 1)
            End While
            Return tabela
        End Function

        Public Function TemRegistros(sql As String, linhas As Integer) As Boolean Implements IDBConnection.TemRegistros
            Return RetornaTabela(sql, linhas).Rows.Count > 0
        End Function

        Public Sub Inicia_Insert(tabela As String) Implements IDBConnection.Inicia_Insert
            Iniciar("INSERT", tabela)
        End Sub

        Public Sub Inicia_Update(tabela As String) Implements IDBConnection.Inicia_Update
            Iniciar("UPDATE", tabela)
        End Sub

        Public Sub Inicia_Delete(tabela As String) Implements IDBConnection.Inicia_Delete
            Iniciar("DELETE", tabela)
        End Sub

        Public Sub Insere_Campo(campo As String, valor As Object, tipo As TiposCampos) Implements IDBConnection.Insere_Campo
            m_campos.Add(New KeyValuePair(Of String, Object)(campo, valor))
        End Sub

        Public Sub Insere_Where(campo As String, valor As Object, tipo As TiposCampos, operador As String) Implements IDBConnection.Insere_Where
            m_condicoes.Add(Tuple.Create(campo, valor, operador))
        End Sub

        ''' <summary>
        ''' Runs the statement built since the last Inicia_ call and returns the rows it touched.
        ''' </summary>
        Public Function Atualiza() As Integer Implements IDBConnection.Atualiza
            Using conexao As New MySqlConnection(m_stringConexao), comando As New MySqlCommand()
                Dim nomes = m_campos.Select(Function(c, i) "@c" & i).ToList()
                Select Case m_comando
                    Case "INSERT"
                        comando.CommandText = $"INSERT INTO {m_tabela} ({String.Join(", ", m_campos.Select(Function(c) c.Key))}) VALUES ({String.Join(", ", nomes)})"
                    Case "UPDATE"
                        comando.CommandText = $"UPDATE {m_tabela} SET {String.Join(", ", m_campos.Select(Function(c, i) c.Key & " = " & nomes(i)))}"
                    Case Else
                        comando.CommandText = $"DELETE FROM {m_tabela}"
                End Select
                If m_condicoes.Count > 0 Then
                    comando.CommandText &= " WHERE " & String.Join(" AND ", m_condicoes.Select(Function(c, i) $"{c.Item1} {c.Item3} @w{i}"))
                End If
                For i As Integer = 0 To m_campos.Count - 1
                    comando.Parameters.AddWithValue(nomes(i), m_campos(i).Value)
                Next
                For i As Integer = 0 To m_condicoes.Count - 1
                    comando.Parameters.AddWithValue("@w" & i, m_condicoes(i).Item2)
                Next
                conexao.Open()
                comando.Connection = conexao
                Return comando.ExecuteNonQuery()
            End Using
        End Function

        Public Function BooleanSQL(valor As Boolean) As String Implements IDBConnection.BooleanSQL
            Return If(valor, "1", "0")
        End Function

        Private Sub Iniciar(comando As String, tabela As String)
            m_comando = comando
            m_tabela = tabela
            m_campos.Clear()
            m_condicoes.Clear()
        End Sub

    End Class

End Namespace
