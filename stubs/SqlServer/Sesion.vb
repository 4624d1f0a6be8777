' Stand-in for SQL Server: a small TDS server over SQLite for this site's tests and local runs.
' Una sesión por conexión: PRELOGIN, LOGIN7, lotes SQL, RPC sp_executesql y ATTENTION.

Class Sesion
    Private Const TDone As Byte = &HFD, TDoneProc As Byte = &HFE, TDoneEnProc As Byte = &HFF
    Private Const TInt As Byte = &H26, TBit As Byte = &H68, TFloat As Byte = &H6D, TFecha As Byte = &H6F, TTexto As Byte = &HE7
    Private Shared ReadOnly Base1900 As New DateTime(1900, 1, 1)
    Private Shared ReadOnly FormatosFecha As String() = {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd"}

    Private ReadOnly Cliente As TcpClient
    Private ReadOnly Flujo As NetworkStream
    Private ReadOnly Spid As Integer
    Private TamPaquete As Integer = 4096
    Private Base As SqliteConnection

    Sub New(cliente As TcpClient, spid As Integer)
        Me.Cliente = cliente
        Me.Flujo = cliente.GetStream()
        Me.Spid = spid
    End Sub

    Sub Atender()
        Try
            Dim tipo As Byte
            Dim datos = LeerMensaje(tipo)
            Do While datos IsNot Nothing
                Select Case tipo
                    Case &H12 : ResponderPrelogin()
                    Case &H10 : ResponderLogin(datos)
                    Case &H1 : ResponderLote(datos)
                    Case &H3 : ResponderRpc(datos)
                    Case &H6
                        Dim t As New Tokens()
                        t.Done(TDone, Tokens.DoneAtencion, 0, 0)
                        Enviar(t.Bytes())
                    Case Else
                        Dim t As New Tokens()
                        t.Falla("Tipo de paquete TDS no soportado: 0x" & Hex(tipo))
                        t.Done(TDone, Tokens.DoneError, 0, 0)
                        Enviar(t.Bytes())
                End Select
                datos = LeerMensaje(tipo)
            Loop
        Catch ex As IOException
            ' El cliente cerró la conexión.
        Catch ex As Exception
            Console.Error.WriteLine("Conexión " & Spid & ": " & ex.ToString())
        Finally
            If Base IsNot Nothing Then Base.Dispose()
            Cliente.Close()
        End Try
    End Sub

    ' Une los paquetes de un mensaje hasta el de estado EOM (los bits 0x08/0x10 de RESETCONNECTION
    ' se aceptan sin más: no hay estado de sesión que reiniciar); Nothing si el cliente cerró.
    Private Function LeerMensaje(ByRef tipo As Byte) As Byte()
        Dim mensaje As New MemoryStream()
        Dim cabecera(7) As Byte
        Do
            If Not LeerExacto(cabecera) Then Return Nothing
            tipo = cabecera(0)
            Dim cuerpo(cabecera(2) * 256 + cabecera(3) - 9) As Byte
            If Not LeerExacto(cuerpo) Then Return Nothing
            mensaje.Write(cuerpo, 0, cuerpo.Length)
            If (cabecera(1) And 3) = 3 Then mensaje.SetLength(0) : Continue Do ' EOM con IGNORE: mensaje descartado
            If (cabecera(1) And 1) <> 0 Then Return mensaje.ToArray()
        Loop
    End Function

    Private Function LeerExacto(buffer As Byte()) As Boolean
        Dim leidos = 0
        While leidos < buffer.Length
            Dim n = Flujo.Read(buffer, leidos, buffer.Length - leidos)
            If n = 0 Then Return False
            leidos += n
        End While
        Return True
    End Function

    ' Parte la respuesta en paquetes (tipo 0x04) del tamaño negociado.
    Private Sub Enviar(datos As Byte())
        Dim pos = 0, numero = 1
        Do
            Dim n = Math.Min(TamPaquete - 8, datos.Length - pos)
            Dim ultimo = pos + n >= datos.Length
            Dim paquete(n + 7) As Byte
            paquete(0) = 4
            paquete(1) = If(ultimo, 1, 0)
            paquete(2) = (n + 8) >> 8
            paquete(3) = (n + 8) And 255
            paquete(4) = (Spid >> 8) And 255
            paquete(5) = Spid And 255
            paquete(6) = numero And 255
            Buffer.BlockCopy(datos, pos, paquete, 8, n)
            Flujo.Write(paquete, 0, paquete.Length)
            pos += n
            numero += 1
            If ultimo Then Exit Do
        Loop
    End Sub

    ' Opciones VERSION, ENCRYPTION = 2 (no soportado: sin TLS), INSTOPT y MARS (apagado).
    Private Sub ResponderPrelogin()
        Enviar(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                           15, 0, 7, &HD0, 0, 0, 2, 0, 0})
    End Sub

    Private Sub ResponderLogin(d As Byte())
        Dim pedido = BitConverter.ToInt32(d, 8)
        Dim tamano = If(pedido >= 512 AndAlso pedido <= 32767, pedido, 4096)
        ' Only the database name is read from LOGIN7. The user name and password are never
        ' checked, so every login succeeds, and a database that does not exist is created by
        ' AbrirBase. SQL Server instead rejects an unknown login or a missing database.
        Dim nombre = Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, 68), BitConverter.ToUInt16(d, 70) * 2)
        If nombre = "" Then nombre = "master"
        Dim t As New Tokens()
        Try
            Base = AbrirBase(nombre)
        Catch ex As Exception
            t.Falla("No se puede abrir la base de datos " & nombre & ": " & ex.Message)
            t.Done(TDone, Tokens.DoneError, 0, 0)
            Enviar(t.Bytes())
            Return
        End Try
        t.CambioEntorno(1, Tokens.Texto1Bytes(nombre), Tokens.Texto1Bytes("master"))
        t.CambioEntorno(7, New Byte() {5}.Concat(Tokens.Intercalacion).ToArray(), New Byte() {0})
        t.CambioEntorno(4, Tokens.Texto1Bytes(CStr(tamano)), Tokens.Texto1Bytes(CStr(TamPaquete)))
        Dim programa = "SqlServer (SQLite)"
        t.Write(CByte(&HAD))
        t.Write(CUShort(1 + 4 + 1 + programa.Length * 2 + 4))
        t.Write(CByte(1))
        t.Write(New Byte() {&H74, 0, 0, 4})
        t.Texto1(programa)
        t.Write(New Byte() {15, 0, 7, &HD0})
        t.Done(TDone, 0, 0, 0)
        Enviar(t.Bytes())
        TamPaquete = tamano
    End Sub

    ' Lote SQL: ALL_HEADERS y luego el texto en UTF-16.
    Private Sub ResponderLote(d As Byte())
        Dim inicio = BitConverter.ToInt32(d, 0)
        Dim t As New Tokens()
        Ejecutar(t, Encoding.Unicode.GetString(d, inicio, d.Length - inicio), New List(Of SqliteParameter), TDone)
        Enviar(t.Bytes())
    End Sub

    ' RPC: sólo sp_executesql (por nombre o ProcID 10): @stmt, @params y los valores.
    Private Sub ResponderRpc(d As Byte())
        Dim t As New Tokens()
        Dim correcto = False
        Try
            Dim p = BitConverter.ToInt32(d, 0)
            Dim largo As Integer = BitConverter.ToUInt16(d, p)
            p += 2
            Dim nombre As String
            If largo = &HFFFF Then
                nombre = If(BitConverter.ToUInt16(d, p) = 10, "sp_executesql", "ProcID " & BitConverter.ToUInt16(d, p))
                p += 2
            Else
                nombre = Encoding.Unicode.GetString(d, p, largo * 2)
                p += largo * 2
            End If
            If Not nombre.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException("Procedimiento no soportado: " & nombre)
            End If
            p += 2
            Dim valores As New List(Of SqliteParameter)
            While p < d.Length AndAlso d(p) <> &HFF AndAlso d(p) <> &H80
                Dim parametro = Encoding.Unicode.GetString(d, p + 1, d(p) * 2)
                p += 1 + d(p) * 2 + 1
                If Not parametro.StartsWith("@") Then parametro = "@" & parametro
                valores.Add(New SqliteParameter(parametro, LeerValor(d, p)))
            End While
            Dim texto = CStr(valores(0).Value)
            correcto = Ejecutar(t, texto, valores.Skip(2).ToList(), TDoneEnProc)
            t.Write(CByte(&H79))
            t.Write(0)
        Catch ex As Exception
            t.Falla(ex.Message)
        End Try
        t.Done(TDoneProc, If(correcto, 0, Tokens.DoneError), 0, 0)
        Enviar(t.Bytes())
    End Sub

    ' Valor de un parámetro RPC (TYPE_INFO y dato); las fechas se pasan como texto yyyy-MM-dd HH:mm:ss.
    Private Function LeerValor(d As Byte(), ByRef p As Integer) As Object
        Dim tipo = d(p)
        p += 1
        Select Case tipo
            Case TInt, TBit, TFloat, TFecha
                Dim n = d(p + 1)
                p += 2
                If n = 0 Then Return DBNull.Value
                Dim valor As Object
                If tipo = TFecha AndAlso n = 4 Then
                    valor = Base1900.AddDays(BitConverter.ToUInt16(d, p)).AddMinutes(BitConverter.ToUInt16(d, p + 2))
                ElseIf tipo = TFecha Then
                    valor = Base1900.AddDays(BitConverter.ToInt32(d, p)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, p + 4) / 0.3))
                ElseIf tipo = TFloat Then
                    valor = If(n = 4, CDbl(BitConverter.ToSingle(d, p)), BitConverter.ToDouble(d, p))
                ElseIf n = 1 Then
                    valor = CLng(d(p))
                ElseIf n = 2 Then
                    valor = CLng(BitConverter.ToInt16(d, p))
                ElseIf n = 4 Then
                    valor = CLng(BitConverter.ToInt32(d, p))
                Else
                    valor = BitConverter.ToInt64(d, p)
                End If
                p += n
                If TypeOf valor Is DateTime Then Return CDate(valor).ToString(FormatosFecha(0), CultureInfo.InvariantCulture)
                Return valor
            Case TTexto, &HEF, &HA7, &HAF, &H63, &H23
                ' ntext/text (el @stmt largo): largo máximo y largo del dato de 4 bytes.
                Dim texto = tipo = &H63 OrElse tipo = &H23
                Dim maximo As Integer = If(texto, -1, BitConverter.ToUInt16(d, p))
                p += If(texto, 4, 2) + 5
                Dim bytes As New MemoryStream()
                If texto Then
                    Dim n = BitConverter.ToInt32(d, p)
                    p += 4
                    If n = -1 Then Return DBNull.Value
                    bytes.Write(d, p, n)
                    p += n
                ElseIf maximo = &HFFFF Then
                    ' PLP (nvarchar(max)): largo total de 8 bytes y trozos con largo de 4 bytes.
                    Dim nulo = BitConverter.ToInt64(d, p) = -1
                    p += 8
                    If nulo Then Return DBNull.Value
                    Dim trozo = BitConverter.ToInt32(d, p)
                    While trozo > 0
                        bytes.Write(d, p + 4, trozo)
                        p += 4 + trozo
                        trozo = BitConverter.ToInt32(d, p)
                    End While
                    p += 4
                Else
                    Dim n As Integer = BitConverter.ToUInt16(d, p)
                    p += 2
                    If n = &HFFFF Then Return DBNull.Value
                    bytes.Write(d, p, n)
                    p += n
                End If
                If tipo = TTexto OrElse tipo = &HEF OrElse tipo = &H63 Then Return Encoding.Unicode.GetString(bytes.ToArray())
                Return Encoding.GetEncoding(28591).GetString(bytes.ToArray())
        End Select
        Throw New NotSupportedException("Tipo de parámetro no soportado: 0x" & Hex(tipo))
    End Function

    ' Ejecuta en SQLite y escribe COLMETADATA/ROW/DONE por cada conjunto, o un DONE con las filas afectadas.
    Private Function Ejecutar(t As Tokens, texto As String, parametros As List(Of SqliteParameter), token As Byte) As Boolean
        Try
            Using cmd As New SqliteCommand(texto, Base)
                For Each parametro In parametros
                    cmd.Parameters.Add(parametro)
                Next
                Using lector = cmd.ExecuteReader()
                    Dim conjuntos = 0
                    Do
                        If lector.FieldCount > 0 Then
                            EscribirConjunto(t, lector, token)
                            conjuntos += 1
                        End If
                    Loop While lector.NextResult()
                    Dim dml = Regex.Match(texto, "(^|;)\s*(INSERT|UPDATE|DELETE)\b", RegexOptions.IgnoreCase)
                    If dml.Success Then
                        ' The command code comes only from the first INSERT, UPDATE or DELETE that
                        ' the regex finds. It is sent in a single DONE carrying RecordsAffected
                        ' for the whole batch, whereas SQL Server sends one DONE per statement.
                        Dim comando = Array.IndexOf({"INSERT", "DELETE", "UPDATE"}, dml.Groups(2).Value.ToUpperInvariant()) + &HC3
                        t.Done(token, Tokens.DoneMas Or Tokens.DoneCuenta, comando, lector.RecordsAffected)
                    ElseIf conjuntos = 0 Then
                        t.Done(token, Tokens.DoneMas, 0, 0)
                    End If
                End Using
            End Using
            Return True
        Catch ex As Exception
            t.Falla(Regex.Replace(ex.Message, "\s*[\r\n]+\s*", ": "))
            t.Done(token, Tokens.DoneMas Or Tokens.DoneError, 0, 0)
            Return False
        End Try
    End Function

    Private Sub EscribirConjunto(t As Tokens, lector As SqliteDataReader, token As Byte)
        Dim n = lector.FieldCount
        Dim filas As New List(Of Object())
        While lector.Read()
            Dim fila(n - 1) As Object
            lector.GetValues(fila)
            filas.Add(fila)
        End While
        Dim tipos(n - 1) As Byte, largos(n - 1) As Byte
        t.Write(CByte(&H81))
        t.Write(CUShort(n))
        For i = 0 To n - 1
            Dim columna = i
            Dim valores = filas.Select(Function(f) f(columna)).Where(Function(v) Not IsDBNull(v)).ToList()
            tipos(i) = TipoColumna(lector.GetDataTypeName(i), valores, largos(i))
            t.Write(0)
            t.Write(CUShort(1))
            t.Write(tipos(i))
            If tipos(i) = TTexto Then
                t.Write(CUShort(8000))
                t.Write(Tokens.Intercalacion)
            Else
                t.Write(largos(i))
            End If
            t.Texto1(lector.GetName(i))
        Next
        For Each fila In filas
            t.Write(CByte(&HD1))
            For i = 0 To n - 1
                EscribirValor(t, tipos(i), largos(i), fila(i))
            Next
        Next
        t.Done(token, Tokens.DoneMas Or Tokens.DoneCuenta, &HC1, filas.Count)
    End Sub

    ' Tipo TDS de una columna: el declarado en la tabla o, para expresiones, el que dan sus valores.
    Private Function TipoColumna(declarado As String, valores As List(Of Object), ByRef largo As Byte) As Byte
        Dim d = declarado.ToUpperInvariant()
        If d = "" AndAlso valores.Count > 0 Then
            If valores.All(AddressOf EsEntero) Then
                d = "INT"
            ElseIf valores.All(Function(v) EsEntero(v) OrElse TypeOf v Is Double) Then
                d = "FLOAT"
            ElseIf valores.All(Function(v) ComoFecha(v) IsNot Nothing) Then
                d = "DATETIME"
            End If
        End If
        If d.Contains("DATE") OrElse d.Contains("TIME") Then
            If valores.All(Function(v) ComoFecha(v) IsNot Nothing) Then largo = 8 : Return TFecha
        ElseIf d.Contains("BIT") OrElse d.Contains("BOOL") Then
            largo = 1 : Return TBit
        ElseIf d.Contains("INT") AndAlso valores.All(AddressOf EsEntero) Then
            largo = If(valores.All(Function(v) CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue), 4, 8)
            Return TInt
        ElseIf {"REAL", "FLOA", "DOUB", "NUM", "DEC", "MONEY"}.Any(Function(x) d.Contains(x)) AndAlso
               valores.All(Function(v) EsEntero(v) OrElse TypeOf v Is Double OrElse TypeOf v Is Decimal) Then
            ' Numeric, decimal and money columns are sent as float, unlike SQL Server, which sends
            ' them with their own decimal or money types.
            largo = 8 : Return TFloat
        End If
        ' Any column matching none of the cases above is sent as nvarchar(4000), even a blob
        ' column. SQL Server keeps the column's real type.
        Return TTexto
    End Function

    Private Shared Function EsEntero(v As Object) As Boolean
        Return TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte OrElse TypeOf v Is Boolean
    End Function

    Private Shared Function ComoFecha(v As Object) As Object
        If TypeOf v Is DateTime Then Return v
        Dim f As DateTime
        If TypeOf v Is String AndAlso DateTime.TryParseExact(CStr(v), FormatosFecha, CultureInfo.InvariantCulture, DateTimeStyles.None, f) Then Return f
        Return Nothing
    End Function

    Private Sub EscribirValor(t As Tokens, tipo As Byte, largo As Byte, v As Object)
        If tipo = TTexto Then
            If IsDBNull(v) Then t.Write(CUShort(&HFFFF)) : Return
            Dim s = If(TypeOf v Is DateTime, CDate(v).ToString(FormatosFecha(0), CultureInfo.InvariantCulture), Convert.ToString(v, CultureInfo.InvariantCulture))
            ' Text is cut to 4000 characters to fit the declared nvarchar(4000), where SQL Server
            ' would return a max-length value whole.
            If s.Length > 4000 Then s = s.Substring(0, 4000)
            t.Write(CUShort(s.Length * 2))
            t.Write(Encoding.Unicode.GetBytes(s))
            Return
        End If
        If IsDBNull(v) Then t.Write(CByte(0)) : Return
        t.Write(largo)
        Select Case tipo
            Case TInt
                If largo = 4 Then t.Write(Convert.ToInt32(v)) Else t.Write(Convert.ToInt64(v))
            Case TBit
                t.Write(CByte(If(Convert.ToBoolean(v), 1, 0)))
            Case TFloat
                t.Write(Convert.ToDouble(v))
            Case TFecha
                Dim f As DateTime = ComoFecha(v)
                Dim dias = (f.Date - Base1900).Days
                Dim tics = CLng(Math.Round(f.TimeOfDay.TotalMilliseconds * 0.3))
                If tics >= 25920000 Then dias += 1 : tics = 0
                t.Write(CInt(dias))
                t.Write(CUInt(tics))
        End Select
    End Sub
End Class
