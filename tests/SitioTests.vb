<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One test per job of the site, through the started site as a user drives it, then the rules
''' and branches those jobs rest on. Each test writes its own rows.
''' </summary>
Public Class SitioTests
    ''' <summary>
    ''' These are the credentials the sign-in test expects the site to accept; the test expects
    ''' "otra" to be refused.
    ''' </summary>
    Private Const Usuario As String = "admin"
    Private Const Contraseña As String = "tcv2026"
    ' The station of the header tests: the tenth character of its PEMEX key, 3, gives 10:00.
    Private Const NumEs As Integer = 5432, Siglas As String = "ESNORTE", RazonSocial As String = "SERVICIO GASOLINERO DEL NORTE SA DE CV", Clave As String = "PR00000003"
    ''' <summary>
    ''' Only the date part is kept, so offsets such as AddHours(10.25) land on exact clock times:
    ''' 10.25 h is 10:15.
    ''' </summary>
    Private ReadOnly Hoy As DateTime = DateTime.Today

    ''' <summary>
    ''' This is the day-first format with seconds that the header labels are compared against.
    ''' </summary>
    Private Shared Function Fecha(ByVal Valor As DateTime) As String
        Return Valor.ToString("dd-MM-yyyy HH:mm:ss")
    End Function

    ''' <summary>
    ''' Login.aspx already shows the station header, so a visitor who has not signed in is enough
    ''' for header checks.
    ''' </summary>
    Private Function Encabezado() As Sitio
        Dim Visita As New Sitio()
        Visita.Abrir("Login.aspx")
        Return Visita
    End Function

    ''' <summary>
    ''' A new Sitio has an empty cookie container, so each list visit signs in afresh.
    ''' </summary>
    Private Function Lista() As Sitio
        Dim Visita As New Sitio()
        Visita.Entrar(Usuario, Contraseña)
        Return Visita
    End Function

    ''' <summary>
    ''' Runs the case on the site restarted under a month-first culture (en-US), then restarts it as before. The
    ''' restart needs another station, so the wait can tell it from the running site.
    ''' </summary>
    Private Sub MesPrimero(ByVal Caso As Action)
        ' NumEs + 1 makes the header differ from the running site, so Estacion rewrites web.config
        ' and waits for the restart instead of returning at once. The Finally block restores NumEs
        ' under es-MX even when the case fails.
        Sitio.Estacion(NumEs + 1, Siglas, RazonSocial, Clave, "en-US")
        Try
            Caso()
        Finally
            Sitio.Estacion(NumEs, Siglas, RazonSocial, Clave)
        End Try
    End Sub

    ' --- Jobs ---

    <Fact>
    Public Sub AppStart_LoadsTheDatabaseStationIntoTheHeader()
        ' No other test uses station 9001, so Estacion must restart the site, and the header can
        ' only show these values if they come from the row just written.
        Sitio.Estacion(9001, "PRUEBA", "ESTACION DE PRUEBA SA DE CV", "PR00000001")
        Dim Visita As Sitio = Encabezado()
        Assert.Equal("9001 (PRUEBA)", Visita.Texto("lblNumEs"))
        Assert.Equal("ESTACION DE PRUEBA SA DE CV", Visita.Texto("lblRazonSocial"))
        Assert.Equal("PR00000001", Visita.Texto("lblClavePemex"))
        ' Whitespace around tags is stripped so the title matches however the markup is indented.
        Assert.Contains("<title>TCV PEMEX (PRUEBA)</title>", Regex.Replace(Visita.Pagina, "\s*(<|>)\s*", "$1"))
    End Sub

    <Fact>
    Public Sub SignIn_RightPasswordOpensTheList_WrongOneAlerts_AnonymousGoesToLogin()
        Dim Anonimo As New Sitio()
        Anonimo.Abrir("Default.aspx")
        ' Direccion is the response URI after redirects, so an anonymous request for Default.aspx
        ' is expected to land on Login.aspx.
        Assert.EndsWith("/tcv/Login.aspx", Anonimo.Direccion.AbsolutePath)

        Dim Intruso As New Sitio()
        Intruso.Entrar(Usuario, "otra")
        Assert.EndsWith("/tcv/Login.aspx", Intruso.Direccion.AbsolutePath)
        ' A wrong password is expected to stay on Login.aspx and write an alert script with the
        ' error.
        Assert.Contains("alert('Usuario y/o Contraseña incorrectos.');", Intruso.Pagina)

        Dim Visita As Sitio = Lista()
        Assert.EndsWith("/tcv/Default.aspx", Visita.Direccion.AbsolutePath)
        Assert.Equal("Transmisiones de Control Volumetrico", Visita.Texto("lblTitulo"))
        Assert.DoesNotContain("alert(", Visita.Pagina)
    End Sub

    <Fact>
    Public Sub Header_ShowsLastAndNextSend()
        Sitio.Estacion(NumEs, Siglas, RazonSocial, Clave)
        ' Enviado is three days ago at 10:15. Transmisiones puts the send time one hour after the
        ' end, so the last-send label expects 11:15 on that day.
        Dim Enviado As DateTime = Hoy.AddDays(-3).AddHours(10.25)
        ' Generado is two days ahead at 09:00 with status 11. The next send is expected the
        ' following day, Hoy+3, at 10:00.
        Dim Generado As DateTime = Hoy.AddDays(2).AddHours(9)
        Sitio.Transmisiones({7001, Enviado.AddHours(-1), Enviado, 3, "ARCHIVO PROCESADO"},
                            {7002, Generado.AddHours(-1), Generado, 11, Nothing})
        Dim Visita As Sitio = Encabezado()
        Assert.Equal(Fecha(Enviado), Visita.Texto("lblFechaArchivoUltimoEnvio"))
        Assert.Equal(Fecha(Enviado.AddHours(1)), Visita.Texto("lblFechaEnvioUltimoArchivo"))
        Assert.Equal("ARCHIVO PROCESADO", Visita.Texto("lblRespuestaPEMEXUltimoEnvio"))
        Assert.EndsWith("images/sem-verde.png", Visita.Imagen("imgUltimoEnvio1"))
        Assert.EndsWith("images/sem-verde.png", Visita.Imagen("imgUltimoEnvio2"))
        Assert.Equal(Fecha(Generado), Visita.Texto("lblFechaArchivoProximoEnvio"))
        Assert.Equal("ARCHIVO XML GENERADO", Visita.Texto("lblEstatusArchivoProximoEnvio"))
        Assert.Equal(Fecha(Hoy.AddDays(3).AddHours(10)), Visita.Texto("lblFechaEnvioProximoArchivo"))
        Assert.EndsWith("images/sem-verde.png", Visita.Imagen("imgProximoEnvio"))

        ' A month-first server culture keeps the day-first schedule: a file of 04-03 09:00 is due 05-03 at 10:00.
        Sitio.Transmisiones({7003, #3/4/2026 8:00:00 AM#, #3/4/2026 9:00:00 AM#, 11, Nothing})
        ' Row 7003 is written before MesPrimero restarts the site. Under en-US the label must
        ' still read 05-03-2026: the day after 4 March, at 10:00, in day-first form.
        MesPrimero(Sub() Assert.Equal("05-03-2026 10:00:00", Encabezado().Texto("lblFechaEnvioProximoArchivo")))
    End Sub

    <Fact>
    Public Sub List_SearchShowsTheRangeWithItsLastDay_EmptyRangeSaysSo()
        ' The rows fall on days -6, -4, -2 (23:30 to 23:45) and -1 (00:30 to 01:00). A search from
        ' -5 to -2 must include 7103 late on the final day, so the last day counts in full, and
        ' must leave out 7101 and 7104.
        Sitio.Transmisiones({7101, Hoy.AddDays(-6), Hoy.AddDays(-6).AddHours(1), 3, "ARCHIVO RECIBIDO"},
                            {7102, Hoy.AddDays(-4).AddHours(8), Hoy.AddDays(-4).AddHours(9), 3, "ARCHIVO RECIBIDO"},
                            {7103, Hoy.AddDays(-2).AddHours(23.5), Hoy.AddDays(-2).AddHours(23.75), 3, "ARCHIVO RECIBIDO"},
                            {7104, Hoy.AddDays(-1).AddMinutes(30), Hoy.AddDays(-1).AddHours(1), 3, "ARCHIVO RECIBIDO"})
        Dim Visita As Sitio = Lista()
        Visita.Enviar(Visita.Nombre("txtFechaInicial"), Hoy.AddDays(-5).ToString("dd/MM/yyyy"),
                      Visita.Nombre("txtFechaFinal"), Hoy.AddDays(-2).ToString("dd/MM/yyyy"), Visita.Nombre("btnBuscar"), "Buscar")
        Assert.Contains(">7102<", Visita.Pagina)
        Assert.Contains(">7103<", Visita.Pagina)
        Assert.DoesNotContain(">7101<", Visita.Pagina)
        Assert.DoesNotContain(">7104<", Visita.Pagina)

        ' No rows fall in January 2001, so the empty-result message must appear.
        Visita.Enviar(Visita.Nombre("txtFechaInicial"), "01/01/2001", Visita.Nombre("txtFechaFinal"), "31/01/2001", Visita.Nombre("btnBuscar"), "Buscar")
        Assert.Contains("No se encontraron Registros de Transmisiones", Visita.Pagina)

        ' A month-first server culture still reads the boxes day first.
        Sitio.Transmisiones({7105, #3/4/2026#, #3/4/2026 1:00:00 AM#, 3, "ARCHIVO RECIBIDO"},
                            {7106, #4/3/2026#, #4/3/2026 1:00:00 AM#, 3, "ARCHIVO RECIBIDO"})
        MesPrimero(Sub()
                       ' The lambda reassigns the captured Visita, so the sign-in happens on the
                       ' restarted en-US site.
                       Visita = Lista()
                       Visita.Enviar(Visita.Nombre("txtFechaInicial"), "01/03/2026", Visita.Nombre("txtFechaFinal"), "10/03/2026", Visita.Nombre("btnBuscar"), "Buscar")
                       Assert.Contains(">7105<", Visita.Pagina)
                       Assert.DoesNotContain(">7106<", Visita.Pagina)
                   End Sub)
    End Sub

    <Fact>
    Public Sub Retry_ResetsTheRowStatusAndReloadsTheList()
        Sitio.Transmisiones({7201, Hoy.AddDays(-2), Hoy.AddDays(-2).AddHours(1), 3, "ARCHIVO RECIBIDO"},
                            {7202, Hoy.AddDays(-1), Hoy.AddDays(-1).AddHours(1), 14, "ARCHIVO CON ERROR EN PROCESAMIENTO"})
        Dim Visita As Sitio = Lista()
        ' Accion posts back the row's link. Row 7201, at status 3, is expected to drop to status 2
        ' and show ARCHIVO ENVIADO with no Consultar link left.
        Visita.Accion(7201)
        Assert.Equal(2, Sitio.Sql("SELECT EstatusEnvio FROM CovesTransmisiones WHERE NumTransmision = 7201").Rows(0)(0))
        Assert.Contains("ARCHIVO ENVIADO", Visita.Fila(7201))
        Assert.DoesNotContain("Consultar", Visita.Fila(7201))
        ' Row 7202, at status 14 with an error reply, is expected to go back to status 11 and show
        ' the full-send label.
        Visita.Accion(7202)
        Assert.Equal(11, Sitio.Sql("SELECT EstatusEnvio FROM CovesTransmisiones WHERE NumTransmision = 7202").Rows(0)(0))
        Assert.Contains("ARCHIVO XML GENERADO (ENVIO TOTAL)", Visita.Fila(7202))
    End Sub

    ' --- Rules the jobs rest on ---

    <Fact>
    Public Sub SendHour_ComesFromTheTenthCharacterOfTheKey()
        ' Row 7301 ends at Hoy+1 01:00 with status 1. With key PR00000003 the next send is
        ' expected at Hoy+2 10:00. With an X in that position it is expected at Hoy+2 00:00.
        Sitio.Transmisiones({7301, Hoy.AddDays(1), Hoy.AddDays(1).AddHours(1), 1, Nothing})
        Sitio.Estacion(NumEs, Siglas, RazonSocial, Clave)
        Assert.Equal(Fecha(Hoy.AddDays(2).AddHours(10)), Encabezado().Texto("lblFechaEnvioProximoArchivo"))
        Sitio.Estacion(NumEs, Siglas, RazonSocial, "PR0000000X")
        Assert.Equal(Fecha(Hoy.AddDays(2)), Encabezado().Texto("lblFechaEnvioProximoArchivo"))
    End Sub

    <Fact>
    Public Sub LastSendLights_FollowThePemexReply()
        ' Each case lists the reply, the first light and the second light. The lowercase reply
        ' with a trailing space is expected to light like "ARCHIVO PROCESADO", so the reply must
        ' match regardless of case and trailing spaces.
        For Each Caso As String() In {New String() {"ARCHIVO RECIBIDO", "verde", "amarillo"},
                                      New String() {"archivo procesado ", "verde", "verde"},
                                      New String() {"ARCHIVO CON ERROR EN PROCESAMIENTO", "verde", "rojo"},
                                      New String() {"ARCHIVO RECHAZADO", "rojo", "rojo"}}
            ' Transmisiones deletes every row first, so each pass sees only row 7401.
            Sitio.Transmisiones({7401, Hoy.AddDays(-1), Hoy.AddDays(-1).AddHours(1), 13, Caso(0)})
            Dim Visita As Sitio = Encabezado()
            Assert.EndsWith("images/sem-" & Caso(1) & ".png", Visita.Imagen("imgUltimoEnvio1"))
            Assert.EndsWith("images/sem-" & Caso(2) & ".png", Visita.Imagen("imgUltimoEnvio2"))
        Next
    End Sub

    <Fact>
    Public Sub NextSendStatus_GeneratedNotGeneratedOrTheErrorReply()
        Dim Enviado As DateTime = Hoy.AddDays(-5).AddHours(7)
        Sitio.Transmisiones({7501, Enviado.AddHours(-1), Enviado, 3, "ARCHIVO RECIBIDO"})
        Dim Visita As Sitio = Encabezado()
        ' With only a sent row from five days ago, the next file is expected to be missing, dated
        ' one day after Enviado, with a red light.
        Assert.Equal("ARCHIVO XML NO GENERADO", Visita.Texto("lblEstatusArchivoProximoEnvio"))
        Assert.Equal(Fecha(Enviado.AddDays(1)), Visita.Texto("lblFechaArchivoProximoEnvio"))
        Assert.EndsWith("images/sem-rojo.png", Visita.Imagen("imgProximoEnvio"))

        ' Adding row 7502 at status 1 is expected to turn the status into generated.
        Sitio.Transmisiones({7501, Enviado.AddHours(-1), Enviado, 3, "ARCHIVO RECIBIDO"},
                            {7502, Enviado, Enviado.AddHours(1), 1, Nothing})
        Assert.Equal("ARCHIVO XML GENERADO", Encabezado().Texto("lblEstatusArchivoProximoEnvio"))

        ' Row 7503, at status 14, is expected to show its own reply as the next-send status.
        Sitio.Transmisiones({7501, Enviado.AddHours(-1), Enviado, 3, "ARCHIVO RECIBIDO"},
                            {7503, Enviado, Enviado.AddHours(1), 14, "ERROR EN LA ESTRUCTURA DEL ARCHIVO"})
        Assert.Equal("ERROR EN LA ESTRUCTURA DEL ARCHIVO", Encabezado().Texto("lblEstatusArchivoProximoEnvio"))
    End Sub

    <Fact>
    Public Sub Grid_ActionTextAndIconFollowStatusAndReply()
        Sitio.Transmisiones({7601, Hoy.AddDays(-3), Hoy.AddDays(-3).AddHours(1), 3, "ARCHIVO RECIBIDO"},
                            {7602, Hoy.AddDays(-3).AddHours(2), Hoy.AddDays(-3).AddHours(3), 13, "ARCHIVO PROCESADO"},
                            {7603, Hoy.AddDays(-2), Hoy.AddDays(-2).AddHours(1), 4, "ARCHIVO CON ERROR EN PROCESAMIENTO"},
                            {7604, Hoy.AddDays(-2).AddHours(2), Hoy.AddDays(-2).AddHours(3), 14, "ARCHIVO RECHAZADO"},
                            {7605, Hoy.AddDays(-1), Hoy.AddDays(-1).AddHours(1), 1, Nothing})
        Dim Visita As Sitio = Lista()
        ' When a row has no action link, the match fails and yields "". Row 7605, at status 1 with
        ' no reply, is expected to have none.
        Dim Enlace = Function(n As Integer) Regex.Match(Visita.Fila(n), "lbAccion_\d+""[^>]*>([^<]*)</a>").Groups(1).Value
        Dim Icono = Function(n As Integer) Regex.Match(Visita.Fila(n), "images/sem-(\w+)\.png").Groups(1).Value
        ' Status 3 and 13 rows offer Consultar (amarillo for received, verde for processed). The
        ' error and rejected rows offer Transmitir in rojo.
        Assert.Equal({"Consultar", "Consultar", "Transmitir", "Transmitir", ""}, {Enlace(7601), Enlace(7602), Enlace(7603), Enlace(7604), Enlace(7605)})
        Assert.Equal({"amarillo", "verde", "rojo", "rojo", "rojo"}, {Icono(7601), Icono(7602), Icono(7603), Icono(7604), Icono(7605)})
    End Sub

    <Fact>
    Public Sub Conversions_EmptyOrInvalidTextGivesZeroAndMinValue()
        ' Empty or non-numeric text is expected to give 0, and unparsable dates DateTime.MinValue,
        ' instead of throwing.
        Assert.Equal(0, ToEntero(""))
        Assert.Equal(0, ToEntero("abc"))
        Assert.Equal(14, ToEntero("14"))
        Assert.Equal(DateTime.MinValue, ToDateTime(""))
        Assert.Equal(DateTime.MinValue, ToDateTime("no es fecha"))
        Assert.Equal(New DateTime(2026, 3, 14, 17, 30, 0), ToDateTime("2026-03-14 17:30:00"))
    End Sub

    <Fact>
    Public Sub DataLayer_FailedQueryReturnsFalse()
        ' The data class works against a separate catalog, TCVFallo. While its table exists, the
        ' first query is expected to succeed.
        Dim Fallo As New ClsTransmisiones("TCVFallo", Sitio.Servidor)
        Assert.True(Fallo.GetCovesUltimoEnvio())
        Using Conexion As New SqlConnection("Data Source=" & Sitio.Servidor & ";Initial Catalog=TCVFallo;User ID=tcv;Password=tcv"),
              Comando As New SqlCommand("DROP TABLE CovesTransmisiones", Conexion)
            Conexion.Open()
            Comando.ExecuteNonQuery()
        End Using
        ' After the table is dropped, each data method is expected to return False rather than
        ' throw.
        Assert.False(Fallo.GetCovesUltimoEnvio())
        Assert.False(Fallo.GetCovesTransmisiones(-1, -1, "01/01/2026", "31/01/2026"))
        Assert.False(Fallo.UpdateCovesTransmisiones(1, 2))
        Fallo.Dispose()
    End Sub
End Class
