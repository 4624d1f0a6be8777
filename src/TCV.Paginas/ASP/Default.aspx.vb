' Builds the control tree of the transmissions search page on top of a master page: two date text
' boxes with calendar pop-ups, a search button and a ten-column grid of transmission rows. The
' constructor loads the shared string resource and file dependency list once per application
' domain. FrameworkInitialize then points each instance at that resource, builds the tree and
' registers the dependencies, in that order. __BuildControlTree hands two content templates to the
' master page, and the larger one assembles the form and calls the grid builder, which calls the
' column builders in turn. Template columns create one label, link or image per row, and their
' DataBinding handlers fill them from the row's data item while the grid binds.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' The builder methods below assign fields such as lblTitulo and gvTransmisiones that are
    ''' declared in the base class, so base-class code can reach the built controls through them.
    ''' </summary>
    Public Class default_aspx
        Inherits Global._Default

        ''' <summary>
        ''' Set after the first constructor run, so the string resource and dependency list below
        ''' are built only once and then shared by every instance of the page.
        ''' </summary>
        Private Shared __initialized As Boolean

        ''' <summary>
        ''' Holds the page's string resource, read once. FrameworkInitialize points each instance at
        ''' it so the resource-based literals in __BuildControlContent2 can take their text from it.
        ''' </summary>
        Private Shared __stringResource As Object

        ''' <summary>
        ''' Wrapped list of the four files this page depends on. It is registered on each instance
        ''' in FrameworkInitialize, so a change to any of them makes the framework treat the page as
        ''' out of date.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            ' Set on every instance, unlike the shared state below, which is loaded only on the
            ' first construction.
            Me.AppRelativeVirtualPath = "~/Default.aspx"
            If (default_aspx.__initialized = False) Then
                default_aspx.__stringResource = Me.ReadStringResource()
                ' New String(3) declares an upper bound of 3, so the array holds four paths at
                ' indexes 0 to 3. Adding a dependency means raising that bound as well.
                Dim dependencies() As String = New String(3) {}
                dependencies(0) = "~/Default.aspx"
                dependencies(1) = "~/MasterPage.master"
                dependencies(2) = "~/MasterPage.master.vb"
                dependencies(3) = "~/Default.aspx.vb"
                default_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                default_aspx.__initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Returning False turns off wiring of handlers by name, so a method such as Page_Load runs
        ''' only if it subscribes itself with Handles or AddHandler.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Content for the master page's head placeholder: a single line break, so this page adds
        ''' nothing else to the head.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblTitulo() As Label
            Dim __ctrl As Label = New Label()
            ' The field is assigned before the label is set up, so the field and the tree share
            ' this one instance. The literal added below becomes the label's starting text.
            Me.lblTitulo = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblTitulo"
            ' The title font is 26 pixels; the date boxes use 14 pixels and the grid 13.
            __ctrl.Font.Size = New FontUnit(New Unit(26, UnitType.Pixel))
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New LiteralControl("Transmisiones de Control Volumetrico"))
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtFechaInicial() As TextBox
            Dim __ctrl As TextBox = New TextBox()
            Me.txtFechaInicial = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtFechaInicial"
            __ctrl.Font.Size = New FontUnit(New Unit(14, UnitType.Pixel))
            ' Ten characters is exactly the length of a date in the calendar's dd/MM/yyyy format,
            ' for example 07/03/2015. The browser applies this limit, so the server can still
            ' receive longer text.
            __ctrl.MaxLength = 10
            __ctrl.Width = New Unit(90, UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlceFechaInicial() As Global.AjaxControlToolkit.CalendarExtender
            Dim __ctrl As Global.AjaxControlToolkit.CalendarExtender = New Global.AjaxControlToolkit.CalendarExtender()
            Me.ceFechaInicial = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "ceFechaInicial"
            ' The extender finds its text box by this ID, so renaming the box means changing this
            ' string too.
            __ctrl.TargetControlID = "txtFechaInicial"
            ' The calendar writes the chosen date into the box in this day-first pattern; for
            ' example, 7 March 2015 becomes 07/03/2015. Server code reading the box has to parse
            ' that same order.
            __ctrl.Format = "dd/MM/yyyy"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtFechaFinal() As TextBox
            Dim __ctrl As TextBox = New TextBox()
            Me.txtFechaFinal = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtFechaFinal"
            __ctrl.Font.Size = New FontUnit(New Unit(14, UnitType.Pixel))
            __ctrl.MaxLength = 10
            __ctrl.Width = New Unit(90, UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlceFechaFinal() As Global.AjaxControlToolkit.CalendarExtender
            Dim __ctrl As Global.AjaxControlToolkit.CalendarExtender = New Global.AjaxControlToolkit.CalendarExtender()
            Me.ceFechaFinal = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            ' Same pairing and format as the initial-date calendar, here for txtFechaFinal.
            __ctrl.ID = "ceFechaFinal"
            __ctrl.TargetControlID = "txtFechaFinal"
            __ctrl.Format = "dd/MM/yyyy"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnBuscar() As Button
            Dim __ctrl As Button = New Button()
            Me.btnBuscar = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            ' No Click handler is added here; because automatic event wiring is off, the search
            ' handler has to subscribe through Handles or AddHandler.
            __ctrl.ID = "btnBuscar"
            __ctrl.Text = "Buscar"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(ByVal __ctrl As TableItemStyle)
            __ctrl.BackColor = System.Drawing.Color.Silver
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control5(ByVal __ctrl As TableItemStyle)
            ' Item styles apply to the data cells of the column; header cells keep the grid's own
            ' header styling.
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.Width = New Unit(50, UnitType.Pixel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As BoundField
            Dim __ctrl As BoundField = New BoundField()
            ' Bound to NumTransmision, the same field used as the grid's first data key.
            __ctrl.DataField = "NumTransmision"
            __ctrl.HeaderText = "No."
            Me.__BuildControl__control5(__ctrl.ItemStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control7(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.Width = New Unit(100, UnitType.Pixel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As BoundField
            Dim __ctrl As BoundField = New BoundField()
            __ctrl.DataField = "FechaInicio"
            ' {0:d} shows the short date pattern of the current culture, so the order shown here
            ' depends on that culture and not on the dd/MM/yyyy used by the calendars.
            __ctrl.DataFormatString = "{0:d}"
            __ctrl.HeaderText = "Fecha"
            Me.__BuildControl__control7(__ctrl.ItemStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As Label
            Dim __ctrl As Label = New Label()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblHoraInicio"
            ' The handler runs when the label's row is data-bound, not when the label is built.
            AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control10
            Return __ctrl
        End Function

        Public Sub __DataBinding__control10(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim dataBindingExpressionBuilderTarget As Label = CType(sender, Label)
            ' Eval below reads the data item of the row being bound. This handler gives correct
            ' text only while the grid is running DataBind.
            ' {0:s} gives the sortable form yyyy-MM-ddTHH:mm:ss, and characters 11 to 18 are the
            ' time. For example, "2015-03-07T14:05:09" gives "14:05:09". The field must be a
            ' DateTime: a null or DBNull value formats to an empty string, and Substring then
            ' throws ArgumentOutOfRangeException.
            dataBindingExpressionBuilderTarget.Text = Eval("FechaInicio", "{0:s}").Substring(11, 8)
        End Sub

        ''' <summary>
        ''' Template body for the start-time column, run once per data row into that row's cell:
        ''' indentation text, a fresh lblHoraInicio label and more indentation. Each grid row is its
        ''' own naming container, so the repeated ID does not clash, and FindControl on a row
        ''' returns that row's label.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control9(ByVal __ctrl As Control)
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Dim __label As Label = Me.__BuildControl__control10()
            __parser.AddParsedSubObject(__label)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control11(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.Width = New Unit(90, UnitType.Pixel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As TemplateField
            Dim __ctrl As TemplateField = New TemplateField()
            ' Passing Nothing as the extract method means this column gives back no values for
            ' two-way binding, so an update command gets nothing from this cell automatically.
            __ctrl.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control9), Nothing)
            __ctrl.HeaderText = "Hora Inicio"
            Me.__BuildControl__control11(__ctrl.ItemStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As Label
            Dim __ctrl As Label = New Label()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblHoraFin"
            AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control14
            Return __ctrl
        End Function

        Public Sub __DataBinding__control14(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim dataBindingExpressionBuilderTarget As Label = CType(sender, Label)
            ' Same time extraction as the start-time label, taking characters 11 to 18 of
            ' FechaFin's sortable form; the same type rule applies.
            dataBindingExpressionBuilderTarget.Text = Eval("FechaFin", "{0:s}").Substring(11, 8)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control13(ByVal __ctrl As Control)
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Dim __label As Label = Me.__BuildControl__control14()
            __parser.AddParsedSubObject(__label)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control15(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.Width = New Unit(90, UnitType.Pixel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As TemplateField
            Dim __ctrl As TemplateField = New TemplateField()
            __ctrl.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control13), Nothing)
            __ctrl.HeaderText = "Hora Fin"
            Me.__BuildControl__control15(__ctrl.ItemStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As Label
            Dim __ctrl As Label = New Label()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblFechaEnvio"
            AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control18
            Return __ctrl
        End Function

        Public Sub __DataBinding__control18(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim dataBindingExpressionBuilderTarget As Label = CType(sender, Label)
            ' FechaEnvio goes through its string form and ToDateTime before it is formatted as
            ' day, month, year and 24-hour time. For example, 7 March 2015 14:05:09 gives
            ' 07/03/2015 14:05:09. The / and : in the pattern are replaced by the current
            ' culture's date and time separators.
            dataBindingExpressionBuilderTarget.Text = ToDateTime(Eval("FechaEnvio").ToString()).ToString("dd/MM/yyyy HH:mm:ss")
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control17(ByVal __ctrl As Control)
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Dim __label As Label = Me.__BuildControl__control18()
            __parser.AddParsedSubObject(__label)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control19(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            ' 150 pixels fits the 19-character result of the send-date and check-date formats (10
            ' for the date, a space and 8 for the time).
            __ctrl.Width = New Unit(150, UnitType.Pixel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As TemplateField
            Dim __ctrl As TemplateField = New TemplateField()
            __ctrl.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control17), Nothing)
            __ctrl.HeaderText = "Fecha Envio"
            Me.__BuildControl__control19(__ctrl.ItemStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As Label
            Dim __ctrl As Label = New Label()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblFechaVerificacion"
            AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control22
            Return __ctrl
        End Function

        Public Sub __DataBinding__control22(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim dataBindingExpressionBuilderTarget As Label = CType(sender, Label)
            ' FechaVerificacionEnvio follows the same string round trip and the same output
            ' pattern as the send date.
            dataBindingExpressionBuilderTarget.Text = ToDateTime(Eval("FechaVerificacionEnvio").ToString()).ToString("dd/MM/yyyy HH:mm:ss")
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control21(ByVal __ctrl As Control)
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Dim __label As Label = Me.__BuildControl__control22()
            __parser.AddParsedSubObject(__label)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control23(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.Width = New Unit(150, UnitType.Pixel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As TemplateField
            Dim __ctrl As TemplateField = New TemplateField()
            __ctrl.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control21), Nothing)
            __ctrl.HeaderText = "Fecha Verificacion"
            Me.__BuildControl__control23(__ctrl.ItemStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As BoundField
            Dim __ctrl As BoundField = New BoundField()
            ' Shows Estatus, which is a different field from EstatusEnvio, the one kept as a data
            ' key.
            __ctrl.DataField = "Estatus"
            __ctrl.HeaderText = "Estatus"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As BoundField
            Dim __ctrl As BoundField = New BoundField()
            __ctrl.DataField = "RespuestaPEMEX"
            __ctrl.HeaderText = "Respuesta PEMEX"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As LinkButton
            Dim __ctrl As LinkButton = New LinkButton()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lbAccion"
            ' The Update command name makes the grid treat a click as an update request for the
            ' row named by the command argument. With no data source control, RowUpdating must be
            ' handled or the grid throws.
            __ctrl.CommandName = "Update"
            AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control28
            Return __ctrl
        End Function

        Public Sub __DataBinding__control28(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim dataBindingExpressionBuilderTarget As LinkButton = CType(sender, LinkButton)
            ' The BindingContainer of a control built inside an item template is the row that
            ' instantiated it, and that row implements IDataItemContainer. Outside such a template
            ' this cast fails.
            Dim Container As IDataItemContainer = CType(dataBindingExpressionBuilderTarget.BindingContainer, IDataItemContainer)
            ' The link carries its row's index as its command argument: Mono's GridView takes a
            ' non-empty argument of the Update command as the index of the row to update. The row's
            ' EstatusEnvio is kept as the second data key.
            dataBindingExpressionBuilderTarget.CommandArgument = System.Convert.ToString(Container.DisplayIndex, System.Globalization.CultureInfo.CurrentCulture)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control27(ByVal __ctrl As Control)
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Dim __linkButton As LinkButton = Me.__BuildControl__control28()
            __parser.AddParsedSubObject(__linkButton)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control29(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.Width = New Unit(40, UnitType.Pixel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As TemplateField
            Dim __ctrl As TemplateField = New TemplateField()
            __ctrl.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control27), Nothing)
            __ctrl.HeaderText = "Accion"
            Me.__BuildControl__control29(__ctrl.ItemStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control32() As Image
            Dim __ctrl As Image = New Image()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "imgEstatus"
            ' Only the height is fixed, so the browser scales the width to keep the picture's
            ' proportions.
            __ctrl.Height = New Unit(20, UnitType.Pixel)
            AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control32
            Return __ctrl
        End Function

        Public Sub __DataBinding__control32(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim dataBindingExpressionBuilderTarget As Image = CType(sender, Image)
            ' Compares the trimmed, upper-cased response text. " archivo recibido " gives
            ' sem-amarillo.png, "ARCHIVO PROCESADO" gives sem-verde.png, and anything else,
            ' including an empty or DBNull value, gives sem-rojo.png. A Nothing value would make
            ' ToString throw.
            dataBindingExpressionBuilderTarget.ImageUrl = If(Eval("RespuestaPEMEX").ToString().Trim().ToUpper() = "ARCHIVO RECIBIDO", "~/images/sem-amarillo.png", If(Eval("RespuestaPEMEX").ToString().Trim().ToUpper() = "ARCHIVO PROCESADO", "~/images/sem-verde.png", "~/images/sem-rojo.png"))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control31(ByVal __ctrl As Control)
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Dim __image As Image = Me.__BuildControl__control32()
            __parser.AddParsedSubObject(__image)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control33(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.Width = New Unit(40, UnitType.Pixel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control30() As TemplateField
            Dim __ctrl As TemplateField = New TemplateField()
            __ctrl.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control31), Nothing)
            ' Empty header: the status image column has no caption.
            __ctrl.HeaderText = ""
            Me.__BuildControl__control33(__ctrl.ItemStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control3(ByVal __ctrl As DataControlFieldCollection)
            ' Columns render in the order they are added, at indexes 0 to 9: number, date, start
            ' time, end time, send date, check date, Estatus, response, action link and status
            ' image. Code that reaches cells by position depends on this order.
            Dim numberField As BoundField = Me.__BuildControl__control4()
            __ctrl.Add(numberField)
            Dim dateField As BoundField = Me.__BuildControl__control6()
            __ctrl.Add(dateField)
            Dim startTimeField As TemplateField = Me.__BuildControl__control8()
            __ctrl.Add(startTimeField)
            Dim endTimeField As TemplateField = Me.__BuildControl__control12()
            __ctrl.Add(endTimeField)
            Dim sendDateField As TemplateField = Me.__BuildControl__control16()
            __ctrl.Add(sendDateField)
            Dim checkDateField As TemplateField = Me.__BuildControl__control20()
            __ctrl.Add(checkDateField)
            Dim statusField As BoundField = Me.__BuildControl__control24()
            __ctrl.Add(statusField)
            Dim responseField As BoundField = Me.__BuildControl__control25()
            __ctrl.Add(responseField)
            Dim actionField As TemplateField = Me.__BuildControl__control26()
            __ctrl.Add(actionField)
            Dim iconField As TemplateField = Me.__BuildControl__control30()
            __ctrl.Add(iconField)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlgvTransmisiones() As GridView
            Dim __ctrl As GridView = New GridView()
            Me.gvTransmisiones = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "gvTransmisiones"
            ' New String(1) gives two slots. For each bound row the grid keeps NumTransmision and
            ' EstatusEnvio in DataKeys, so handlers can read a row's EstatusEnvio even though no
            ' column shows it.
            Dim keyNames() As String = New String(1) {}
            keyNames(0) = "NumTransmision"
            keyNames(1) = "EstatusEnvio"
            __ctrl.DataKeyNames = keyNames
            ' __BuildControl__control2 also applies Silver to the alternating style, so changing
            ' the stripe colour means changing both places.
            __ctrl.AlternatingRowStyle.BackColor = System.Drawing.Color.Silver
            __ctrl.Font.Size = New FontUnit(New Unit(13, UnitType.Pixel))
            ' With automatic columns off, only the ten columns added by __BuildControl__control3
            ' appear; other fields of the bound data are not shown.
            __ctrl.AutoGenerateColumns = False
            __ctrl.Width = New Unit(90, UnitType.Percentage)
            ' Shown in place of the rows when the grid is bound to a source with no rows.
            __ctrl.EmptyDataText = "No se encontraron Registros de Transmisiones"
            Me.__BuildControl__control2(__ctrl.AlternatingRowStyle)
            Me.__BuildControl__control3(__ctrl.Columns)
            Return __ctrl
        End Function

        ''' <summary>
        ''' Content for the master page's ContentPlaceHolder1. Controls and markup are added in
        ''' render order, so moving a call moves the element on the page. The resource-based
        ''' literals carry the markup between the controls, and their arguments must match the
        ''' shared string resource exactly.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent2(ByVal __ctrl As Control)
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <table style=""height:500px; width: 100%"">" & vbCrLf & "        <tr>" & vbCrLf & "            <td style=""height:1px;"">&nbsp;</td>" & vbCrLf & "        </tr>" & vbCrLf & "        <tr>" & vbCrLf & "            <td style=""height:50px; text-align: center"">" & vbCrLf & "                "))
            __parser.AddParsedSubObject(Me.__BuildControllblTitulo())
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1760, 568, True))
            __parser.AddParsedSubObject(Me.__BuildControltxtFechaInicial())
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            __parser.AddParsedSubObject(Me.__BuildControlceFechaInicial())
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2328, 286, True))
            __parser.AddParsedSubObject(Me.__BuildControltxtFechaFinal())
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            __parser.AddParsedSubObject(Me.__BuildControlceFechaFinal())
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                    </tr>" & vbCrLf & "                                    <tr>" & vbCrLf & "                                        <td colspan=""2"" align=""right"">" & vbCrLf & "                                            "))
            __parser.AddParsedSubObject(Me.__BuildControlbtnBuscar())
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2614, 475, True))
            ' The grid is added after the search button, so results render below the date filters.
            __parser.AddParsedSubObject(Me.__BuildControlgvTransmisiones())
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            </td>" & vbCrLf & "        </tr>" & vbCrLf & "    </table>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As default_aspx)
            __ctrl.Title = ""
            ' The master page is set while the tree is built, before PreInit ends, as the
            ' framework requires. The content template keys below must match placeholder IDs in
            ' that master page, or the page fails at run time.
            __ctrl.MasterPageFile = "~/MasterPage.master"
            ' Gives the page a chance to set its culture before the tree is used; the grid's date
            ' formats and the separators in the label formats follow the current culture.
            Me.InitializeCulture()
            Me.AddContentTemplate("head", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent2)))
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf))
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The resource pointer must be set before any resource-based literal is created,
            ' because those literals take their text from it.
            Me.SetStringResourcePointer(default_aspx.__stringResource, 0)
            Me.__BuildControlTree(Me)
            ' Registers the shared dependency list, loaded once in the constructor, with this
            ' instance.
            Me.AddWrappedFileDependencies(default_aspx.__fileDependencies)
            ' Turns on request validation, so a later read of form, query string or cookie values
            ' that look like markup throws HttpRequestValidationException instead of returning
            ' them.
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' A fixed value for this page type that the framework uses in its view state checks,
            ' so it should stay tied to this page's control tree.
            Return 1726112464
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Only forwards to the base class, which runs the page life cycle for the request.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
