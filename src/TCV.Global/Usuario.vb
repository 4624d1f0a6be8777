''' <summary>
''' Usuario que entro al sitio con su nombre y contraseña; se guarda en la sesion.
''' </summary>
Public Class Usuario
End Class
