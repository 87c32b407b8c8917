' Stand-in for the maker's Secullum.Traducao: the program's texts are already in its own language,
' so they are given back unchanged.
Namespace Traducao

    Public Class Traducao

        Public Function TraduzPalavra(texto As String, Optional opcao1 As Boolean = False, Optional opcao2 As Boolean = False) As String
            Return texto
        End Function

        Public Sub TraduzTela(tela As Form, Optional excecoes As Object = Nothing, Optional opcao1 As Boolean = False, Optional opcao2 As Boolean = False)
        End Sub

    End Class

End Namespace
