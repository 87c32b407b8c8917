''' <summary>
''' Holds one time-clock punch: date, time text, identifier and sequence number.
''' </summary>
Public Class Marcacao
    Public Property Data As Date
    Public Property Hora As String
    Public Property Identificador As String
    Public Property Nsr As Integer
End Class
