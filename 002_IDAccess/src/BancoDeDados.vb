Imports System.Configuration

''' <summary>
''' The program's database: where it is comes from the BancoDeDados connection string of the
''' program's config file.
''' </summary>
Public Class BancoDeDados

    Public Shared ReadOnly Property StringConexao As String
        Get
            Return ConfigurationManager.ConnectionStrings("BancoDeDados").ConnectionString
        End Get
    End Property

    Public Function RetornaConexao() As Secullum.DBA.IDBConnection
        Return New Secullum.DBA.ConexaoMySql(StringConexao)
    End Function

    Public Function RetornaTabela(sql As String) As DataTable
        Return RetornaConexao().RetornaTabela(sql, 0)
    End Function

End Class
