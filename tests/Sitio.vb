''' <summary>
''' A visitor of the site that "tcv.sh test" starts: keeps its cookies, posts the page's form back
''' as the browser does, and reads the page's controls. The Shared members write the tests' own
''' rows to the site's database through SqlClient.
''' </summary>
Public Class Sitio
    Private Shared ReadOnly Url As New Uri(Environment.GetEnvironmentVariable("TCV_URL"))
    Private ReadOnly Galletas As New CookieContainer()
    Public Pagina As String
    Public Direccion As Uri
    Public Espera As Integer = 100000

    Public Function Abrir(ByVal Ruta As String) As String
        Return Pide(New Uri(Url, Ruta), Nothing)
    End Function

    ''' <summary>
    ''' Posts the current page's form back with its hidden fields and the given fields.
    ''' </summary>
    Public Function Enviar(ByVal ParamArray Campos() As String) As String
        Dim Cuerpo As New List(Of String)
        For Each Oculto As Match In Regex.Matches(Pagina, "<input[^>]*type=""hidden""[^>]*>")
            Cuerpo.Add(Uri.EscapeDataString(Valor(Oculto.Value, "name")) & "=" & Uri.EscapeDataString(Valor(Oculto.Value, "value")))
        Next
        For i As Integer = 0 To Campos.Length - 1 Step 2
            Dim Campo As String = Uri.EscapeDataString(Campos(i)) & "="
            Cuerpo.RemoveAll(Function(c) c.StartsWith(Campo))
            Cuerpo.Add(Campo & Uri.EscapeDataString(Campos(i + 1)))
        Next
        Return Pide(Direccion, String.Join("&", Cuerpo))
    End Function

    Public Function Entrar(ByVal Usuario As String, ByVal Contraseña As String) As String
        Abrir("Login.aspx")
        Return Enviar(Nombre("txtUsuario"), Usuario, Nombre("txtContraseña"), Contraseña, Nombre("btnEntrar"), "Entrar")
    End Function

    ''' <summary>
    ''' Clicks a grid row's action link: the row is the one whose cells show the transmission number.
    ''' </summary>
    Public Function Accion(ByVal NumTransmision As Integer) As String
        Dim Destino As String = Regex.Match(Fila(NumTransmision), "__doPostBack\(&#39;([^&]*)&#39;").Groups(1).Value
        Return Enviar("__EVENTTARGET", Destino, "__EVENTARGUMENT", "")
    End Function

    Public Function Fila(ByVal NumTransmision As Integer) As String
        Return Regex.Matches(Pagina, "<tr[^>]*>.*?</tr>", RegexOptions.Singleline).Cast(Of Match).First(Function(m) Regex.IsMatch(m.Value, ">\s*" & NumTransmision & "\s*<")).Value
    End Function

    ''' <summary>
    ''' Text of the page's element whose id ends with the control's id.
    ''' </summary>
    Public Function Texto(ByVal Id As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(Pagina, "id=""[^""]*" & Id & """[^>]*>([^<]*)<").Groups(1).Value)
    End Function

    Public Function Imagen(ByVal Id As String) As String
        Return Valor(Regex.Match(Pagina, "<img[^>]*id=""[^""]*" & Id & """[^>]*>").Value, "src")
    End Function

    Public Function Nombre(ByVal Id As String) As String
        Return Regex.Match(Pagina, "name=""([^""]*\$" & Id & ")""").Groups(1).Value
    End Function

    Private Shared Function Valor(ByVal Etiqueta As String, ByVal Atributo As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(Etiqueta, "\s" & Atributo & "=""([^""]*)""").Groups(1).Value)
    End Function

    Private Function Pide(ByVal Direccion As Uri, ByVal Cuerpo As String) As String
        Dim Peticion As HttpWebRequest = CType(WebRequest.Create(Direccion), HttpWebRequest)
        Peticion.CookieContainer = Galletas
        Peticion.Timeout = Espera
        If Cuerpo IsNot Nothing Then
            Peticion.Method = "POST"
            Peticion.ContentType = "application/x-www-form-urlencoded"
            Using Escritor As New IO.StreamWriter(Peticion.GetRequestStream())
                Escritor.Write(Cuerpo)
            End Using
        End If
        Using Respuesta As HttpWebResponse = CType(Peticion.GetResponse(), HttpWebResponse), Lector As New IO.StreamReader(Respuesta.GetResponseStream())
            Me.Direccion = Respuesta.ResponseUri
            Pagina = Lector.ReadToEnd()
        End Using
        Return Pagina
    End Function

    ' --- The site's database ---

    Public Shared ReadOnly Servidor As String = Environment.GetEnvironmentVariable("TCV_SQL")

    Public Shared Function Sql(ByVal Instruccion As String, ByVal ParamArray Valores() As Object) As DataTable
        Using Conexion As New SqlConnection("Data Source=" & Servidor & ";Initial Catalog=TCV;User ID=tcv;Password=tcv"),
              Comando As New SqlCommand(Instruccion, Conexion)
            For i As Integer = 0 To Valores.Length - 1
                Comando.Parameters.AddWithValue("@p" & i, Valores(i))
            Next
            Dim Tabla As New DataTable()
            Conexion.Open()
            Tabla.Load(Comando.ExecuteReader())
            Return Tabla
        End Using
    End Function

    ''' <summary>
    ''' Leaves only the given transmissions (number, start, end, status, reply) in the database; each
    ''' is sent an hour after it ends and checked two hours after.
    ''' </summary>
    Public Shared Sub Transmisiones(ByVal ParamArray Filas()() As Object)
        Sql("DELETE FROM CovesTransmisiones")
        For Each F As Object() In Filas
            Sql("INSERT INTO CovesTransmisiones (NumTransmision, FechaInicio, FechaFin, FechaEnvio, FechaVerificacionEnvio, EstatusEnvio, RespuestaPEMEX) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                F(0), F(1), F(2), CDate(F(2)).AddHours(1), CDate(F(2)).AddHours(2), F(3), F(4))
        Next
    End Sub

    ''' <summary>
    ''' Unless the header already shows it under that server culture, writes the station and the culture and restarts the
    ''' site (a rewritten web.config makes ASP.NET start the application again), then waits until the header shows the new
    ''' station. A change of culture alone needs another station too, or the wait can end before the restart.
    ''' </summary>
    Public Shared Sub Estacion(ByVal NumEs As Integer, ByVal Siglas As String, ByVal RazonSocial As String, ByVal ClavePemex As String, Optional ByVal Cultura As String = "es-MX")
        Dim Muestra = Function(Visita As Sitio) Visita.Abrir("Login.aspx") IsNot Nothing AndAlso Visita.Texto("lblNumEs") = String.Format("{0} ({1})", NumEs, Siglas) AndAlso
                                                Visita.Texto("lblRazonSocial") = RazonSocial AndAlso Visita.Texto("lblClavePemex") = ClavePemex
        Dim Configuracion As String = IO.Path.Combine(Environment.GetEnvironmentVariable("TCV_SITE"), "web.config")
        Dim Actual As String = IO.File.ReadAllText(Configuracion)
        Dim Nueva As String = Regex.Replace(Actual, "(\sculture="")[^""]*", "${1}" & Cultura)
        If Nueva = Actual AndAlso Muestra(New Sitio()) Then Return
        Sql("UPDATE Estacion SET NumEs = @p0, Siglas = @p1, RazonSocial = @p2, ClavePemex = @p3", NumEs, Siglas, RazonSocial, ClavePemex)
        IO.File.WriteAllText(Configuracion, Nueva)
        For Intento As Integer = 1 To 120
            Try
                ' A request that reaches the server while the application restarts can go unanswered.
                If Muestra(New Sitio() With {.Espera = 10000}) Then Return
            Catch ex As WebException
            End Try
            Threading.Thread.Sleep(1000)
        Next
        Throw New TimeoutException("The site did not start again with station " & NumEs)
    End Sub
End Class
