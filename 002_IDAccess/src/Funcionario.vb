''' <summary>
''' Holds one employee's identifying, login and schedule data as plain settable properties.
''' </summary>
Public Class Funcionario
    Public Property Id As Integer
    Public Property Codigo As Long
    Public Property Matricula As String
    Public Property Nome As String
    Public Property Senha As String
    Public Property Situacao As Char
    Public Property HorarioID As Integer
    Public Property NumeroProvisorio As String
End Class
