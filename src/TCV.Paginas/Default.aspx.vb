' Lists transmissions for a date range in a grid and lets a row's action change that row's send
' status. On first load the range is filled with the last seven days and the search runs straight
' away. Each search or row action opens its own ClsTransmisiones for the current station's
' database and server. Row binding labels the action from the row's status, and updating maps that
' status, saves it and searches again.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls.HtmlControl
Imports System.Web.UI.HtmlControls

Partial Public Class _Default
    Inherits ClsPaginas
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            ' Dates are kept as dd/MM/yyyy text and passed as strings to the search, e.g.
            ' 05/03/2024 to 12/03/2024.
            Me.txtFechaInicial.Text = Now.AddDays(-7).ToString("dd/MM/yyyy")
            Me.txtFechaFinal.Text = Now.ToString("dd/MM/yyyy")
            ' Calling the handler directly means the first view shows results without a click.
            btnBuscar_Click(New Object, New System.EventArgs)
        End If
    End Sub


    Protected Sub btnBuscar_Click(sender As Object, e As System.EventArgs) Handles btnBuscar.Click
        Using objTransmisiones As ClsTransmisiones = New ClsTransmisiones(EstacionActual.BaseDatos, EstacionActual.ServidorSQL)
            ' The grid is only rebound when the query returns True; otherwise it keeps its earlier
            ' rows.
            If objTransmisiones.GetCovesTransmisiones(-1, -1, txtFechaInicial.Text, txtFechaFinal.Text) Then
                Me.gvTransmisiones.DataSource = FiltraParametros(objTransmisiones.DtResultados, "", "FechaInicio", Nothing)
                Me.gvTransmisiones.DataBind()
            End If
        End Using
    End Sub

    Protected Sub gvTransmisiones_RowDataBound(sender As Object, e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles gvTransmisiones.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then
            ' Statuses other than 3, 4, 13 and 14 leave the link text as it was.
            Select Case ToEntero(DBCampo(e.Row, "EstatusEnvio"))
                Case 3, 13
                    FCLinkButton(e.Row, "lbAccion").Text = "Consultar"
                Case 4, 14
                    FCLinkButton(e.Row, "lbAccion").Text = "Transmitir"
            End Select
        End If
    End Sub

    Protected Sub gvTransmisiones_RowUpdating(sender As Object, e As System.Web.UI.WebControls.GridViewUpdateEventArgs) Handles gvTransmisiones.RowUpdating
        Dim intNumeroTransmision As Integer = ToEntero(DataKey(gvTransmisiones.Rows(e.RowIndex), "NumTransmision"))
        Dim intEstatusEnvio As Integer = ToEntero(DataKey(gvTransmisiones.Rows(e.RowIndex), "EstatusEnvio"))
        Dim objTransmisiones As ClsTransmisiones = New ClsTransmisiones(EstacionActual.BaseDatos, EstacionActual.ServidorSQL)

        ' Maps 3→2, 4→1, 13→12 and 14→11, so a row at 13 is saved as 12; any other status is saved
        ' unchanged.
        Select Case intEstatusEnvio
            Case 3
                intEstatusEnvio = 2
            Case 4
                intEstatusEnvio = 1
            Case 13
                intEstatusEnvio = 12
            Case 14
                intEstatusEnvio = 11
        End Select

        If objTransmisiones.UpdateCovesTransmisiones(intNumeroTransmision, intEstatusEnvio) Then
        End If

        objTransmisiones.Dispose()

        ' The search runs whether or not the update returned True.
        btnBuscar_Click(New Object(), New System.EventArgs())
    End Sub
End Class
