' Stand-in for SQL Server: a small TDS server over SQLite for this site's tests and local runs.
' Uso: mono SqlServer.exe <puerto> <carpetaDatos>
' Escucha en 127.0.0.1:<puerto>; cada base de datos nombrada en el LOGIN7 es un archivo
' <carpetaDatos>/<Base>.sqlite, creado con Esquema.sql (y seed.sql si existe) la primera vez.

Module Programa
    Private CarpetaDatos As String
    Private ReadOnly CandadoCrear As New Object()

    Sub Main(args As String())
        If args.Length < 2 Then
            Console.Error.WriteLine("Uso: mono SqlServer.exe <puerto> <carpetaDatos>")
            Environment.Exit(2)
        End If
        Dim puerto = Integer.Parse(args(0))
        CarpetaDatos = Path.GetFullPath(args(1))
        Directory.CreateDirectory(CarpetaDatos)
        Dim escucha As New TcpListener(IPAddress.Loopback, puerto)
        escucha.Start()
        Console.WriteLine("SqlServer (SQLite) escuchando en 127.0.0.1:" & puerto & ", datos en " & CarpetaDatos)
        Dim spid = 50
        Do
            Dim cliente = escucha.AcceptTcpClient()
            spid += 1
            Dim sesion As New Sesion(cliente, spid)
            Dim hilo As New Thread(AddressOf sesion.Atender)
            hilo.IsBackground = True
            hilo.Start()
        Loop
    End Sub

    ' Abre (y crea si hace falta) el archivo SQLite de la base indicada.
    Function AbrirBase(nombre As String) As SqliteConnection
        Dim archivo = Path.Combine(CarpetaDatos, Regex.Replace(nombre, "[^A-Za-z0-9_\-]", "_") & ".sqlite")
        SyncLock CandadoCrear
            Dim nueva = Not File.Exists(archivo)
            Dim cn As New SqliteConnection("Data Source=" & archivo & ";Version=3")
            cn.Open()
            Try
                EjecutarArchivo(cn, "PRAGMA busy_timeout = 10000")
                If nueva Then
                    Dim carpeta = AppDomain.CurrentDomain.BaseDirectory
                    EjecutarArchivo(cn, File.ReadAllText(Path.Combine(carpeta, "Esquema.sql")))
                    Dim semilla = Path.Combine(carpeta, "seed.sql")
                    If File.Exists(semilla) Then EjecutarArchivo(cn, File.ReadAllText(semilla))
                End If
            Catch
                cn.Dispose()
                If nueva Then File.Delete(archivo)
                Throw
            End Try
            Return cn
        End SyncLock
    End Function

    Private Sub EjecutarArchivo(cn As SqliteConnection, texto As String)
        Using cmd As New SqliteCommand(texto, cn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub
End Module
