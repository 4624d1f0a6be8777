' At application start, reads the SQL server and database names from the local machine registry
' into Application state. When a server name is present, it builds an Estacion object through
' ClsEstacion and stores it as Application("Estacion") with those names copied onto it. Both
' registry reads must run before CreaObjetoEstacion, which reads the names back from Application
' state.
Imports System.Web.SessionState
Imports Microsoft.Win32


Namespace ASP
Public Class global_asax
    Inherits System.Web.HttpApplication

    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)

        ' A missing registry key or value is stored as an empty string, never Nothing.
        Application("BaseDatos") = Leer("BaseDatos")
        Application("ServidorSQL") = Leer("ServidorSQL")
        CreaObjetoEstacion()
    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub CreaObjetoEstacion()
        Dim ClaseParametros As ClsEstacion

        If Not Application("ServidorSQL") Is Nothing Then
            ' A blank or whitespace-only server name leaves Application("Estacion") unset.
            If Not Trim(Application("ServidorSQL").ToString) = "" Then
                ClaseParametros = New ClsEstacion(Application("BaseDatos").ToString, Application("ServidorSQL").ToString)
                Using ClaseParametros
                    Application("Estacion") = ClaseParametros.GetEstacion
                    DirectCast(Application("Estacion"), Estacion).ServidorSQL = Application("ServidorSQL").ToString
                    DirectCast(Application("Estacion"), Estacion).BaseDatos = Application("BaseDatos").ToString
                    ' The current database starts out equal to the configured one.
                    DirectCast(Application("Estacion"), Estacion).BaseDatosActual = Application("BaseDatos").ToString
                End Using
            End If
        End If
    End Sub

    Function Leer(ByVal NombreClave As String) As String
        ' Función que devuelve el valor de una clave del registro de windows

        Dim key As RegistryKey
        Dim Valor As String

        key = Registry.LocalMachine.OpenSubKey("SOFTWARE\VELLARO\VELLARO\")

        Valor = ""

        If Not key Is Nothing Then
            Try
                ' GetValue returns Nothing for an absent value, so ToString throws and the Catch
                ' yields an empty string.
                Valor = key.GetValue(NombreClave).ToString
            Catch
                Valor = ""
            End Try
            key.Close()
        End If
        Leer = Valor
    End Function

End Class
End Namespace
