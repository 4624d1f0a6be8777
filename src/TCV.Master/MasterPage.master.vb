' Master page that shows the current station's identity and the status of its last and next file
' transmissions. On the first request, Page_Load makes sure the session holds a station, taking
' the application-wide one when it is missing. CargaEstacion then fills the header labels, and
' CargaFechasEnvio queries transmission rows through ClsTransmisiones to set dates and
' traffic-light images. Both loaders read the station through EstacionActual, so the session value
' must be set before either runs.
Imports AjaxControlToolkit
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.HttpContext

Public Class MasterPage
    Inherits System.Web.UI.MasterPage

#Region "Declaracion y definicion de variables"

    Protected WithEvents head As System.Web.UI.WebControls.ContentPlaceHolder
    Protected WithEvents ToolkitScriptManager1 As ToolkitScriptManager
    Protected WithEvents lblNumEs As System.Web.UI.WebControls.Label
    Protected WithEvents lblRazonSocial As System.Web.UI.WebControls.Label
    Protected WithEvents lblClavePemex As System.Web.UI.WebControls.Label
    Protected WithEvents lblFechaArchivoUltimoEnvio As System.Web.UI.WebControls.Label
    Protected WithEvents imgUltimoEnvio1 As System.Web.UI.WebControls.Image
    Protected WithEvents imgUltimoEnvio2 As System.Web.UI.WebControls.Image
    Protected WithEvents lblFechaEnvioUltimoArchivo As System.Web.UI.WebControls.Label
    Protected WithEvents lblRespuestaPEMEXUltimoEnvio As System.Web.UI.WebControls.Label
    Protected WithEvents lblFechaArchivoProximoEnvio As System.Web.UI.WebControls.Label
    Protected WithEvents imgProximoEnvio As System.Web.UI.WebControls.Image
    Protected WithEvents lblFechaEnvioProximoArchivo As System.Web.UI.WebControls.Label
    Protected WithEvents lblEstatusArchivoProximoEnvio As System.Web.UI.WebControls.Label
    Protected WithEvents ContentPlaceHolder1 As System.Web.UI.WebControls.ContentPlaceHolder
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

#End Region

#Region "Eventos de la pagina"
    ''' <summary>
    ''' Evento que carga la pagina Master
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs only on the initial request; postbacks do not reload the labels or images here.
        If Not Page.IsPostBack Then

            ' The application-level station is copied in only when the session has none, so a
            ' station already held by this session is kept.
            If Session("Estacion") Is Nothing Then
                Session("Estacion") = Application("Estacion")
            End If

            CargaEstacion()
            CargaFechasEnvio()
        End If
    End Sub
#End Region

#Region "Metodos"
    ''' <summary>
    ''' Objeto para obtener la estacion actual
    ''' </summary>
    Public ReadOnly Property EstacionActual() As Estacion
        Get
            ' Reads and casts the session value on every access, so a change to
            ' Session("Estacion") is seen at once.
            Return CType(Session("Estacion"), Estacion)
        End Get
    End Property

    ''' <summary>
    ''' Muestra datos generales de la estacion
    ''' </summary>
    Protected Sub CargaEstacion()
        lblNumEs.Text = EstacionActual.NumEs.ToString
        lblRazonSocial.Text = EstacionActual.RazonSocial
        lblClavePemex.Text = EstacionActual.ClavePemex
    End Sub
    ''' <summary>
    ''' Carga las fechas de envio de la estacion
    ''' </summary>
    Protected Sub CargaFechasEnvio()
        ' Built from the station's database name and SQL server, and disposed when the Using block
        ' ends. Nothing is shown when the query call returns False or yields no rows.
        Using objTransmisiones As New ClsTransmisiones(EstacionActual.BaseDatos, EstacionActual.ServidorSQL)
            Dim DR As DataRow
            Dim FechaUltimoEnvio, FechaProximoArchivo, FechaProximoEnvio As DateTime
            Dim HorasEnvio As Integer


            If objTransmisiones.GetCovesUltimoEnvio AndAlso objTransmisiones.DtResultados.Rows.Count > 0 Then

                'Inicializar Variables
                FechaUltimoEnvio = New DateTime(1979, 1, 28)
                ' The year-1979 value marks "not found"; the Year = 1979 test below checks whether
                ' any row replaced it.
                FechaProximoArchivo = New DateTime(1979, 1, 28)
                FechaProximoEnvio = New DateTime(1979, 1, 28)

                '**********************
                'Revisa tabla CovesE para obtener fecha del ultimo envio
                '**********************
                For Each DR In objTransmisiones.DtResultados.Rows
                    ' Rows are read in the order returned, and a later row of the same status
                    ' group overwrites what an earlier one set, so the last matching row wins.
                    Select Case ToEntero(DR("EstatusEnvio").ToString)
                        Case EstatusEnvio.ArchivoEnviado, EstatusEnvio.ArchivoCreado
                            FechaUltimoEnvio = ToDateTime(DR("FechaFin").ToString)
                            lblFechaArchivoUltimoEnvio.Text = ToDateTime(DR("FechaFin").ToString).ToString("dd-MM-yyyy HH:mm:ss")
                            lblFechaEnvioUltimoArchivo.Text = ToDateTime(DR("FechaEnvio").ToString).ToString("dd-MM-yyyy HH:mm:ss")
                            lblRespuestaPEMEXUltimoEnvio.Text = DR("RespuestaPEMEX").ToString

                            ' The trimmed, upper-cased response picks two lights: received gives
                            ' green/yellow, processed gives green/green, and processing error
                            ' gives green/red. Any other non-empty text gives red/red, and an
                            ' empty response leaves both images unchanged.
                            Select Case DR("RespuestaPEMEX").ToString.Trim.ToUpper
                                Case "ARCHIVO RECIBIDO"
                                    imgUltimoEnvio1.ImageUrl = "~/images/sem-verde.png"
                                    imgUltimoEnvio2.ImageUrl = "~/images/sem-amarillo.png"
                                Case "ARCHIVO PROCESADO"
                                    imgUltimoEnvio1.ImageUrl = "~/images/sem-verde.png"
                                    imgUltimoEnvio2.ImageUrl = "~/images/sem-verde.png"
                                Case "ARCHIVO CON ERROR EN PROCESAMIENTO"
                                    imgUltimoEnvio1.ImageUrl = "~/images/sem-verde.png"
                                    imgUltimoEnvio2.ImageUrl = "~/images/sem-rojo.png"
                                Case Else
                                    If DR("RespuestaPEMEX").ToString.Trim <> "" Then
                                        imgUltimoEnvio1.ImageUrl = "~/images/sem-rojo.png"
                                        imgUltimoEnvio2.ImageUrl = "~/images/sem-rojo.png"
                                    End If
                            End Select

                        ' These statuses mean a file is already prepared for the next send, so
                        ' their end date becomes the next-file date.
                        Case EstatusEnvio.ArchivoXMLCreado, EstatusEnvio.EnvioTotalEnProceso
                            FechaProximoArchivo = ToDateTime(DR("FechaFin").ToString)
                    End Select
                Next

                '**********************
                'Revisa tabla CovesD para obtener fecha del próximo envio
                '**********************

                If FechaProximoArchivo.Year = 1979 Then

                    ' With no pending row, the next file is assumed to be one day after the last
                    ' send. If no sent row was found either, this is one day after the marker
                    ' value.
                    FechaProximoArchivo = FechaUltimoEnvio.AddDays(1)
                    lblEstatusArchivoProximoEnvio.Text = "ARCHIVO XML NO GENERADO"

                Else

                    lblEstatusArchivoProximoEnvio.Text = "ARCHIVO XML GENERADO"

                End If

                lblFechaArchivoProximoEnvio.Text = FechaProximoArchivo.ToString("dd-MM-yyyy HH:mm:ss")

                ' The tenth character of ClavePemex gives the send hour as 4 + 2 × digit, so '3'
                ' gives 10. Substring throws if the key is shorter than ten characters, and a
                ' non-digit leaves HorasEnvio at 0, which is midnight.
                Select Case EstacionActual.ClavePemex.Substring(9, 1)
                    Case "0"
                        HorasEnvio = 4
                    Case "1"
                        HorasEnvio = 6
                    Case "2"
                        HorasEnvio = 8
                    Case "3"
                        HorasEnvio = 10
                    Case "4"
                        HorasEnvio = 12
                    Case "5"
                        HorasEnvio = 14
                    Case "6"
                        HorasEnvio = 16
                    Case "7"
                        HorasEnvio = 18
                    Case "8"
                        HorasEnvio = 20
                    Case "9"
                        HorasEnvio = 22
                End Select

                ' The send is set for the day after the next-file date, at HorasEnvio o'clock with
                ' minutes and seconds zeroed. For example, a file finished at 23:15 with digit '0'
                ' is sent at 04:00:00 the following day.
                With FechaProximoArchivo.AddDays(1)
                    FechaProximoEnvio = New DateTime(.Year, .Month, .Day, HorasEnvio, 0, 0)
                End With
                lblFechaEnvioProximoArchivo.Text = FechaProximoEnvio.ToString("dd-MM-yyyy HH:mm:ss")

                ' Green while the send time is still ahead, and red once it is more than two hours
                ' past. During the two hours after it, the image keeps its existing URL.
                If FechaProximoEnvio > Now Then
                    imgProximoEnvio.ImageUrl = "~/images/sem-verde.png"
                ElseIf FechaProximoEnvio.AddHours(2) < Now Then
                    imgProximoEnvio.ImageUrl = "~/images/sem-rojo.png"
                End If
            End If

        End Using

    End Sub


#End Region
End Class
