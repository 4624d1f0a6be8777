''' <summary>
''' Pagina base de las paginas del sitio que trabajan con la estacion de la sesion.
''' </summary>
Public Class ClsPaginas
    Inherits System.Web.UI.Page

    Public ReadOnly Property EstacionActual() As Estacion
        Get
            Return CType(Session("Estacion"), Estacion)
        End Get
    End Property

    ''' <summary>
    ''' Vista de la tabla con el filtro y el orden dados.
    ''' </summary>
    Public Function FiltraParametros(ByVal Tabla As DataTable, ByVal Filtro As String, ByVal Orden As String, ByVal Parametros As Object) As DataView
        Return New DataView(Tabla, Filtro, Orden, DataViewRowState.CurrentRows)
    End Function

    ''' <summary>
    ''' Campo del dato de la fila, como texto.
    ''' </summary>
    Public Function DBCampo(ByVal Fila As GridViewRow, ByVal Campo As String) As String
        Return DataBinder.Eval(Fila.DataItem, Campo).ToString()
    End Function

    ''' <summary>
    ''' LinkButton de la fila con ese id.
    ''' </summary>
    Public Function FCLinkButton(ByVal Fila As GridViewRow, ByVal Id As String) As LinkButton
        Return CType(Fila.FindControl(Id), LinkButton)
    End Function

    ''' <summary>
    ''' Valor de la llave de datos con ese nombre para la fila del grid.
    ''' </summary>
    Public Function DataKey(ByVal Fila As GridViewRow, ByVal Nombre As String) As String
        Return CType(Fila.NamingContainer, GridView).DataKeys(Fila.RowIndex).Values(Nombre).ToString()
    End Function
End Class
