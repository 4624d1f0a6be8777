''' <summary>
''' Valida los usuarios del sitio contra la base de datos.
''' </summary>
Public Class ClsUsuarios
    Inherits ClsConexion

    Public Sub New(ByVal BaseDatos As String, ByVal ServidorSQL As String)
        MyBase.New(BaseDatos, ServidorSQL)
    End Sub

    ''' <summary>
    ''' Devuelve el usuario cuyo nombre y contraseña coinciden, o Nothing.
    ''' </summary>
    Public Function ValidarUsuario(ByVal NombreUsuario As String, ByVal Contraseña As String) As Usuario
        Dim Tabla As New DataTable()
        Dim Comando As New SqlCommand("SELECT Usuario FROM Usuarios WHERE Usuario = @Usuario AND Contrasena = @Contrasena")
        Comando.Parameters.AddWithValue("@Usuario", NombreUsuario)
        Comando.Parameters.AddWithValue("@Contrasena", Contraseña)
        If Consulta(Comando, Tabla) AndAlso Tabla.Rows.Count > 0 Then
            Return New Usuario()
        End If
        Return Nothing
    End Function
End Class
