''' <summary>
''' Datos de la estacion de servicio y de la base de datos donde se guardan sus transmisiones.
''' </summary>
Public Class Estacion
    Public Property NumEs As Integer
    Public Property Siglas As String
    Public Property RazonSocial As String
    Public Property ClavePemex As String
    Public Property ServidorSQL As String
    Public Property BaseDatos As String
    Public Property BaseDatosActual As String
End Class
