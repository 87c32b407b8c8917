' Stand-in for Control iD's SDK: CidUsuario and RepCidUsbUserManagement, the users that a clock takes
' from a USB drive. usuarios.dat is written in a plain binary layout of this stand-in's own: the count,
' then each user's fields in the order below; digitais.dat holds a count of 0.
Public Class CidUsuario
    Public Property PIS As ULong
    Public Property Nome As String
    Public Property Codigo As UInteger
    Public Property Senha As String
    Public Property Barras As String
    Public Property RFID As UInteger
    Public Property Priv As Integer
End Class

Public Class RepCidUsbUserManagement

    Public Shared Sub GravarDados(usuarios As List(Of CidUsuario), arquivoUsuarios As IO.BinaryWriter, arquivoDigitais As IO.BinaryWriter)
        arquivoUsuarios.Write(usuarios.Count)
        For Each usuario In usuarios
            arquivoUsuarios.Write(usuario.PIS)
            arquivoUsuarios.Write(usuario.Nome)
            arquivoUsuarios.Write(usuario.Codigo)
            arquivoUsuarios.Write(usuario.Senha)
            arquivoUsuarios.Write(usuario.Barras)
            arquivoUsuarios.Write(usuario.RFID)
            arquivoUsuarios.Write(usuario.Priv)
        Next
        arquivoDigitais.Write(0)
    End Sub

End Class
