' Fills the master page header with the current station's data and the status of its file
' transmissions. On first load, Page_Load copies the application-wide station into the session if
' it is missing, then sets the title and calls CargaEstacion and CargaFechasEnvio, which both read
' the station through EstacionActual. CargaFechasEnvio queries the station's transmission rows and
' keeps the date of the last sent file and of the pending one. It then derives the next scheduled
' send time from one character of the station's key and sets labels and traffic-light images from
' these values. Nothing here runs on postback.
Imports System.Web.UI.WebControls

Partial Class MasterPage
    Inherits System.Web.UI.MasterPage
    Public ReadOnly Property EstacionActual() As Estacion
        Get
            ' Returns Nothing when the session has no "Estacion" entry, so callers depend on
            ' Page_Load having filled it first.
            Return CType(Session("Estacion"), Estacion)
        End Get
    End Property


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            ' The session is filled from the application-wide station only when it is empty, so a
            ' station already held by this session is kept.
            If Session("Estacion") Is Nothing Then
                Session("Estacion") = Application("Estacion")
            End If
            Me.titleMaster.Text = String.Format("TCV PEMEX ({0})", EstacionActual.Siglas.Trim)
            CargaEstacion()
            CargaFechasEnvio()
        End If
    End Sub

    Protected Sub CargaEstacion()
        Me.lblNumEs.Text = String.Format("{0} ({1})", EstacionActual.NumEs, EstacionActual.Siglas.Trim)
        Me.lblRazonSocial.Text = EstacionActual.RazonSocial
        Me.lblClavePemex.Text = EstacionActual.ClavePemex
    End Sub

    Protected Sub CargaFechasEnvio()
        Dim UltimaFechaEnvio As DateTime
        Dim ProximaFechaEnvio As DateTime
        ' Both dates start at this sentinel, and a year of 1979 later shows that no matching row
        ' overwrote the pending date.
        Dim FechaDefault As DateTime = #1/28/1979#
        Dim HorasProgramadas As Integer


        Using objTransmisiones As New ClsTransmisiones(EstacionActual.BaseDatos, EstacionActual.ServidorSQL)

            ' When the query fails or returns no rows, none of the transmission labels or images
            ' are set.
            If objTransmisiones.GetCovesUltimoEnvio() Then
                If objTransmisiones.DtResultados.Rows.Count > 0 Then

                    UltimaFechaEnvio = FechaDefault
                    ProximaFechaEnvio = FechaDefault
                    ' Rows are handled in the order returned, and each matching row overwrites the
                    ' earlier values, so the last row of each status group wins.
                    For Each dr As DataRow In objTransmisiones.DtResultados.Rows
                        Select Case ToEntero(dr("EstatusEnvio").ToString)
                            Case 3, 13
                                'envio
                                UltimaFechaEnvio = ToDateTime(dr("FechaFin").ToString)
                                Me.lblFechaArchivoUltimoEnvio.Text = ToDateTime(dr("FechaFin").ToString).ToString("dd-MM-yyyy HH:mm:ss")
                                Me.lblFechaEnvioUltimoArchivo.Text = ToDateTime(dr("FechaEnvio").ToString).ToString("dd-MM-yyyy HH:mm:ss")
                                Me.lblRespuestaPEMEXUltimoEnvio.Text = dr("RespuestaPEMEX").ToString
                                Select Case dr("RespuestaPEMEX").ToString.Trim.ToUpper
                                    Case "ARCHIVO RECIBIDO"
                                        Me.imgUltimoEnvio1.ImageUrl = "~/images/sem-verde.png"
                                        Me.imgUltimoEnvio2.ImageUrl = "~/images/sem-amarillo.png"
                                    Case "ARCHIVO PROCESADO"
                                        Me.imgUltimoEnvio1.ImageUrl = "~/images/sem-verde.png"
                                        Me.imgUltimoEnvio2.ImageUrl = "~/images/sem-verde.png"
                                    Case "ARCHIVO CON ERROR EN PROCESAMIENTO"
                                        Me.imgUltimoEnvio1.ImageUrl = "~/images/sem-verde.png"
                                        Me.imgUltimoEnvio2.ImageUrl = "~/images/sem-rojo.png"
                                    Case Else
                                        ' An empty response leaves both images as they were.
                                        If Not dr("RespuestaPEMEX").ToString.Trim = "" Then
                                            Me.imgUltimoEnvio1.ImageUrl = "~/images/sem-rojo.png"
                                            Me.imgUltimoEnvio2.ImageUrl = "~/images/sem-rojo.png"
                                        End If
                                End Select
                            Case 1, 11
                                'IA generado
                                ProximaFechaEnvio = ToDateTime(dr("FechaFin").ToString)
                                Me.lblEstatusArchivoProximoEnvio.Text = "ARCHIVO XML GENERADO"
                            Case 4, 14
                                'enviado con error
                                ProximaFechaEnvio = ToDateTime(dr("FechaFin").ToString)
                                Me.lblEstatusArchivoProximoEnvio.Text = dr("RespuestaPEMEX").ToString
                        End Select

                    Next

                    ' If no row had status 1, 11, 4 or 14, the pending file is assumed for the day
                    ' after the last send. If no sent row existed either, this gives 29-01-1979.
                    If ProximaFechaEnvio.Year = 1979 Then
                        ProximaFechaEnvio = UltimaFechaEnvio.AddDays(1)
                        Me.lblEstatusArchivoProximoEnvio.Text = "ARCHIVO XML NO GENERADO"
                    End If


                    Me.lblFechaArchivoProximoEnvio.Text = ProximaFechaEnvio.ToString("dd-MM-yyyy HH:mm:ss")

                    ' The tenth character of the key picks the send hour as 4 plus twice the
                    ' digit, so '3' gives 10. A key shorter than ten characters throws, and a
                    ' non-digit leaves the hour at 0.
                    Select Case EstacionActual.ClavePemex.Substring(9, 1)
                        Case "0"
                            HorasProgramadas = 4
                        Case "1"
                            HorasProgramadas = 6
                        Case "2"
                            HorasProgramadas = 8
                        Case "3"
                            HorasProgramadas = 10
                        Case "4"
                            HorasProgramadas = 12
                        Case "5"
                            HorasProgramadas = 14
                        Case "6"
                            HorasProgramadas = 16
                        Case "7"
                            HorasProgramadas = 18
                        Case "8"
                            HorasProgramadas = 20
                        Case "9"
                            HorasProgramadas = 22
                    End Select

                    ' The next send is the day after the pending file, at the scheduled hour with
                    ' zero minutes. For example, a pending file of 05-03 14:20 with hour 10 gives
                    ' 06-03 10:00.
                    ProximaFechaEnvio = New DateTime(ProximaFechaEnvio.AddDays(1).Year, ProximaFechaEnvio.AddDays(1).Month, ProximaFechaEnvio.AddDays(1).Day, HorasProgramadas, 0, 0)


                    Me.lblFechaEnvioProximoArchivo.Text = ProximaFechaEnvio.ToString("dd-MM-yyyy HH:mm:ss")

                    ' The image is green while the send is still ahead and red once more than two
                    ' hours have passed. Within those two hours it is left unchanged.
                    If ProximaFechaEnvio > Now Then
                        Me.imgProximoEnvio.ImageUrl = "~/images/sem-verde.png"
                    ElseIf ProximaFechaEnvio.AddHours(2) < Now Then
                        Me.imgProximoEnvio.ImageUrl = "~/images/sem-rojo.png"
                    End If

                End If
            End If


        End Using
    End Sub

End Class
