''' <summary>
''' Carries one fingerprint template with its owner identifier, finger, flags and type.
''' </summary>
Public Class Digital
    Public Property NIdentificador As Long
    Public Property Dedo As String
    Public Property Master As Boolean
    Public Property Panico As Boolean
    Public Property Template As String
    Public Property Tipo As Int32
End Class
