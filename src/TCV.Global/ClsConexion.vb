''' <summary>
''' Conexion a la base de datos SQL Server de la estacion; base de las clases de datos.
''' </summary>
Public MustInherit Class ClsConexion
    Implements IDisposable

    Protected Conexion As SqlConnection

    Public Sub New(ByVal BaseDatos As String, ByVal ServidorSQL As String)
        ' El usuario y la contraseña de SQL Server estan en el web.config del sitio.
        Dim Cadena As New SqlConnectionStringBuilder()
        Cadena.DataSource = ServidorSQL
        Cadena.InitialCatalog = BaseDatos
        Cadena.UserID = System.Configuration.ConfigurationManager.AppSettings("UsuarioSQL") & ""
        Cadena.Password = System.Configuration.ConfigurationManager.AppSettings("PasswordSQL") & ""
        Conexion = New SqlConnection(Cadena.ConnectionString)
    End Sub

    ''' <summary>
    ''' Llena la tabla con el resultado de la consulta; devuelve False si la consulta falla.
    ''' </summary>
    Protected Function Consulta(ByVal Comando As SqlCommand, ByVal Tabla As DataTable) As Boolean
        Try
            Comando.Connection = Conexion
            Using Adaptador As New SqlDataAdapter(Comando)
                Adaptador.Fill(Tabla)
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Ejecuta la instruccion; devuelve False si falla.
    ''' </summary>
    Protected Function Ejecuta(ByVal Comando As SqlCommand) As Boolean
        Try
            Comando.Connection = Conexion
            Conexion.Open()
            Comando.ExecuteNonQuery()
            Return True
        Catch
            Return False
        Finally
            Conexion.Close()
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Conexion.Dispose()
    End Sub
End Class
