''' <summary>
''' Tipos de mensaje que se muestran al usuario.
''' </summary>
Public Enum TipoMensaje
    Alerta
End Enum

''' <summary>
''' Conversiones y mensajes que usan las paginas del sitio.
''' </summary>
Public Module Funciones

    ''' <summary>
    ''' Convierte el texto a entero; un texto vacio o no valido da 0.
    ''' </summary>
    Public Function ToEntero(ByVal Texto As String) As Integer
        Dim Valor As Integer
        Integer.TryParse(Texto, Valor)
        Return Valor
    End Function

    ''' <summary>
    ''' Convierte el texto a fecha con la cultura dada, o con la actual; un texto vacio o no valido da DateTime.MinValue.
    ''' </summary>
    Public Function ToDateTime(ByVal Texto As String, Optional ByVal Cultura As IFormatProvider = Nothing) As DateTime
        Dim Valor As DateTime
        DateTime.TryParse(Texto, Cultura, Globalization.DateTimeStyles.None, Valor)
        Return Valor
    End Function

    ''' <summary>
    ''' Muestra el mensaje al usuario en el navegador cuando la pagina carga.
    ''' </summary>
    Public Sub Alert(ByVal Pagina As Page, ByVal Mensaje As String, ByVal Tipo As TipoMensaje, ByVal Foco As String)
        Pagina.ClientScript.RegisterStartupScript(Pagina.GetType(), "Alert", String.Format("alert('{0}');", HttpUtility.JavaScriptStringEncode(Mensaje)), True)
    End Sub
End Module
