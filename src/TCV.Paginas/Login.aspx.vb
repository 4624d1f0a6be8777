' Login page: the button handler passes the typed user name and password to ValidarUsuarios, which
' checks them through ClsUsuarios against the database and server of the application-wide station.
' The result and the station go into session state; on a match forms authentication issues its
' ticket and redirects, otherwise an alert is shown.
Imports System.Data.SqlClient

Public Class Login
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtUsuario As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RFVRFC As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtContraseña As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RFVNumFacturaE1 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents lblMensaje As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnEntrar As Global.System.Web.UI.WebControls.Button
    Protected WithEvents lbl As Global.System.Web.UI.WebControls.Label

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property


    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property


    Public Property EstacionActual() As Estacion
        Get
            ' Reads application state, so every session sees the same station object; the setter
            ' writes ViewState instead, which this getter never reads.
            Return Application("Estacion")
        End Get
        Set(ByVal value As Estacion)
            ViewState("EstacionActual") = value
        End Set
    End Property

    Protected Sub btnEntrar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEntrar.Click
        ValidarUsuarios(txtUsuario.Text, txtContraseña.Text)
    End Sub

    Protected Sub ValidarUsuarios(ByVal NombreUsuario As String, ByVal Contraseña As String)
        ' The database name and SQL server both come from the station, so Application("Estacion")
        ' must be set before any login, or this line throws on Nothing.
        Dim objUsuarios As ClsUsuarios = New ClsUsuarios(EstacionActual.BaseDatosActual, EstacionActual.ServidorSQL)
        Dim Usr As Usuario = Nothing

        Usr = objUsuarios.ValidarUsuario(NombreUsuario, Contraseña)

        ' Stored even when Nothing, so a failed attempt replaces any user left in the session.
        Session("Usuario") = Usr
        Session("Estacion") = Me.EstacionActual
        objUsuarios.Dispose()

        If Usr IsNot Nothing Then ' si coincide el usuario y la contraseña
            ' The ticket's user name is the fixed text SIG, not the typed name; False makes the
            ' cookie non-persistent.
            Web.Security.FormsAuthentication.RedirectFromLoginPage("SIG", False)
        Else
            Alert(Me, "Usuario y/o Contraseña incorrectos.", TipoMensaje.Alerta, "")
        End If
    End Sub
End Class
