' Stand-in for SQL Server: a small TDS server over SQLite for this site's tests and local runs.
' Escritura de los tokens TDS de una respuesta (little-endian, texto en UTF-16).

Class Tokens
    Inherits BinaryWriter

    ' Intercalación SQL_Latin1_General_CP1_CI_AS (LCID 0x0409, sort id 52).
    Public Shared ReadOnly Intercalacion As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Public Const DoneMas As Integer = &H1, DoneError As Integer = &H2, DoneCuenta As Integer = &H10, DoneAtencion As Integer = &H20
    Private UltimoDone As Integer = -1

    Sub New()
        MyBase.New(New MemoryStream())
    End Sub

    ' B_VARCHAR: largo en caracteres (1 byte) y texto.
    Sub Texto1(s As String)
        If s.Length > 255 Then s = s.Substring(0, 255)
        Write(CByte(s.Length))
        Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Shared Function Texto1Bytes(s As String) As Byte()
        Return New Byte() {CByte(s.Length)}.Concat(Encoding.Unicode.GetBytes(s)).ToArray()
    End Function

    ' DONE, DONEPROC o DONEINPROC; se recuerda su posición para quitarle DONE_MORE si resulta el último.
    Sub Done(token As Byte, estado As Integer, comando As Integer, filas As Long)
        Write(token)
        UltimoDone = CInt(BaseStream.Position)
        Write(CUShort(estado))
        Write(CUShort(comando))
        Write(filas)
    End Sub

    Sub CambioEntorno(tipo As Byte, nuevo As Byte(), anterior As Byte())
        Write(CByte(&HE3))
        Write(CUShort(1 + nuevo.Length + anterior.Length))
        Write(tipo)
        Write(nuevo)
        Write(anterior)
    End Sub

    ' ERROR de severidad 16: SqlClient lo convierte en SqlException y la conexión sigue útil.
    Sub Falla(mensaje As String)
        If mensaje.Length > 2000 Then mensaje = mensaje.Substring(0, 2000)
        Write(CByte(&HAA))
        Write(CUShort(4 + 1 + 1 + 2 + mensaje.Length * 2 + 1 + 1 + 4))
        Write(50000)
        Write(CByte(1))
        Write(CByte(16))
        Write(CUShort(mensaje.Length))
        Write(Encoding.Unicode.GetBytes(mensaje))
        Write(CByte(0))
        Write(CByte(0))
        Write(1)
    End Sub

    Function Bytes() As Byte()
        Dim b = CType(BaseStream, MemoryStream).ToArray()
        If UltimoDone >= 0 Then b(UltimoDone) = CByte(b(UltimoDone) And Not DoneMas)
        Return b
    End Function
End Class
