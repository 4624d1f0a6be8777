''' <summary>
''' Lee la estacion guardada en la base de datos.
''' </summary>
Public Class ClsEstacion
    Inherits ClsConexion

    Public Sub New(ByVal BaseDatos As String, ByVal ServidorSQL As String)
        MyBase.New(BaseDatos, ServidorSQL)
    End Sub

    ''' <summary>
    ''' Devuelve la estacion de la base de datos, o Nothing si no hay o la consulta falla.
    ''' </summary>
    Public Function GetEstacion() As Estacion
        Dim Tabla As New DataTable()
        If Not Consulta(New SqlCommand("SELECT NumEs, Siglas, RazonSocial, ClavePemex FROM Estacion"), Tabla) OrElse Tabla.Rows.Count = 0 Then
            Return Nothing
        End If
        Dim Fila As DataRow = Tabla.Rows(0)
        Return New Estacion With {.NumEs = ToEntero(Fila("NumEs").ToString), .Siglas = Fila("Siglas").ToString,
                                  .RazonSocial = Fila("RazonSocial").ToString, .ClavePemex = Fila("ClavePemex").ToString}
    End Function
End Class
