''' <summary>
''' Consulta y actualiza las transmisiones de control volumetrico (COVES) de la estacion.
''' </summary>
Public Class ClsTransmisiones
    Inherits ClsConexion

    ''' <summary>
    ''' Filas de la ultima consulta.
    ''' </summary>
    Public DtResultados As New DataTable()

    Public Sub New(ByVal BaseDatos As String, ByVal ServidorSQL As String)
        MyBase.New(BaseDatos, ServidorSQL)
    End Sub

    ''' <summary>
    ''' Estatus, fechas y respuesta de PEMEX de cada transmision, de la mas antigua a la mas reciente.
    ''' </summary>
    Public Function GetCovesUltimoEnvio() As Boolean
        DtResultados = New DataTable()
        Return Consulta(New SqlCommand("SELECT EstatusEnvio, FechaFin, FechaEnvio, RespuestaPEMEX FROM CovesTransmisiones ORDER BY FechaFin"), DtResultados)
    End Function

    ''' <summary>
    ''' Transmisiones iniciadas entre las dos fechas (dd/MM/yyyy), el dia final incluido. Un numero
    ''' de transmision o un estatus de -1 no filtra por ese campo.
    ''' </summary>
    Public Function GetCovesTransmisiones(ByVal NumTransmision As Integer, ByVal EstatusEnvio As Integer, ByVal FechaInicial As String, ByVal FechaFinal As String) As Boolean
        Dim Comando As New SqlCommand("SELECT t.NumTransmision, t.FechaInicio, t.FechaFin, t.FechaEnvio, t.FechaVerificacionEnvio, e.Descripcion AS Estatus, t.RespuestaPEMEX, t.EstatusEnvio " &
                                      "FROM CovesTransmisiones t LEFT JOIN EstatusEnvio e ON e.EstatusEnvio = t.EstatusEnvio " &
                                      "WHERE (@NumTransmision = -1 OR t.NumTransmision = @NumTransmision) AND (@EstatusEnvio = -1 OR t.EstatusEnvio = @EstatusEnvio) " &
                                      "AND t.FechaInicio >= @FechaInicial AND t.FechaInicio < @FechaFinal ORDER BY t.FechaInicio")
        Comando.Parameters.AddWithValue("@NumTransmision", NumTransmision)
        Comando.Parameters.AddWithValue("@EstatusEnvio", EstatusEnvio)
        ' Las fechas de la pagina van con el dia primero, sea cual sea la cultura del servidor.
        Dim DiaPrimero As Globalization.CultureInfo = Globalization.CultureInfo.GetCultureInfo("es-MX")
        Comando.Parameters.AddWithValue("@FechaInicial", ToDateTime(FechaInicial, DiaPrimero).Date)
        Comando.Parameters.AddWithValue("@FechaFinal", ToDateTime(FechaFinal, DiaPrimero).Date.AddDays(1))
        DtResultados = New DataTable()
        Return Consulta(Comando, DtResultados)
    End Function

    ''' <summary>
    ''' Cambia el estatus de envio de la transmision.
    ''' </summary>
    Public Function UpdateCovesTransmisiones(ByVal NumTransmision As Integer, ByVal EstatusEnvio As Integer) As Boolean
        Dim Comando As New SqlCommand("UPDATE CovesTransmisiones SET EstatusEnvio = @EstatusEnvio WHERE NumTransmision = @NumTransmision")
        Comando.Parameters.AddWithValue("@EstatusEnvio", EstatusEnvio)
        Comando.Parameters.AddWithValue("@NumTransmision", NumTransmision)
        Return Ejecuta(Comando)
    End Function
End Class
