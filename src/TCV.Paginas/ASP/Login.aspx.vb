Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Builds the login form's control tree on top of the Login code-behind and wires it into the
    ''' master page. The first instance to run the constructor sets the shared string resource and
    ''' the file-dependency list. Later instances reuse them. On each request, FrameworkInitialize
    ''' points the page at that resource, builds the tree and registers the dependencies.
    ''' __BuildControlContent2 then lays out, in render order, the text boxes, validators, labels
    ''' and button whose fields and click handler Login declares.
    ''' </summary>
    Public Class login_aspx
        Inherits Global.Login

        ''' <summary>
        ''' These three shared fields are filled together by the first constructor run and read by
        ''' every later instance, so __initialized must be set only after the other two are
        ''' assigned.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Login.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' Bounds 0 to 3 give four entries: the page, the master page and the code file of
                ' each.
                Dim dependencies(3) As String
                dependencies(0) = "~/Login.aspx"
                dependencies(1) = "~/MasterPage.master"
                dependencies(2) = "~/MasterPage.master.vb"
                dependencies(3) = "~/Login.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' False means Page_ methods are not hooked by name, so Login's handlers must use Handles
        ''' clauses, as btnEntrar_Click does.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The "head" placeholder gets an empty content, so this page adds nothing there.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlLabel4() As Label
            Dim ctrl As New Label()
            ' Storing the new control in the inherited field, before anything else runs, is what
            ' lets Login's code reach it; each builder below does the same.
            Me.Label4 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label4"
            ctrl.Font.Names = New String() {"Verdana"}
            ctrl.Font.Size = FontUnit.Large
            ctrl.Text = "Capture su Usuario y Contraseña"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlLabel1() As Label
            Dim ctrl As New Label()
            Me.Label1 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label1"
            ctrl.Font.Names = New String() {"Verdana"}
            ctrl.Font.Size = FontUnit.Large
            ctrl.Text = "Usuario"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtUsuario() As TextBox
            Dim ctrl As New TextBox()
            Me.txtUsuario = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtUsuario"
            ctrl.Width = New Unit(120.0, UnitType.Pixel)
            ctrl.Font.Names = New String() {"Verdana"}
            ctrl.Font.Size = FontUnit.Large
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlRFVRFC() As RequiredFieldValidator
            Dim ctrl As New RequiredFieldValidator()
            Me.RFVRFC = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "RFVRFC"
            ' This must match the ID set on the user text box. A validator finds its target by ID
            ' in the same naming container, so renaming either one alone makes the page throw when
            ' the validator initializes.
            ctrl.ControlToValidate = "txtUsuario"
            ctrl.ErrorMessage = "*"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlLabel2() As Label
            Dim ctrl As New Label()
            Me.Label2 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "Label2"
            ctrl.Font.Names = New String() {"Verdana"}
            ctrl.Font.Size = FontUnit.Large
            ctrl.Text = "Contraseña"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtContraseña() As TextBox
            Dim ctrl As New TextBox()
            Me.txtContraseña = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtContraseña"
            ctrl.Width = New Unit(120.0, UnitType.Pixel)
            ctrl.Font.Names = New String() {"Verdana"}
            ctrl.Font.Size = FontUnit.Large
            ' In Password mode the box does not write its value back out, so after a failed
            ' postback the user must retype it.
            ctrl.TextMode = TextBoxMode.Password
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlRFVNumFacturaE1() As RequiredFieldValidator
            Dim ctrl As New RequiredFieldValidator()
            Me.RFVNumFacturaE1 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "RFVNumFacturaE1"
            ' As with RFVRFC, this string must stay equal to the password box's ID.
            ctrl.ControlToValidate = "txtContraseña"
            ctrl.ErrorMessage = "*"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblMensaje() As Label
            Dim ctrl As New Label()
            Me.lblMensaje = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblMensaje"
            ctrl.Font.Names = New String() {"Verdana"}
            ' A single space rather than empty text, so the label renders with content before any
            ' message is set.
            ctrl.Text = " "
            ctrl.Font.Size = FontUnit.Large
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnEntrar() As Button
            Dim ctrl As New Button()
            Me.btnEntrar = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnEntrar"
            ctrl.Text = "Entrar"
            ctrl.Width = New Unit(130.0, UnitType.Pixel)
            ctrl.Font.Names = New String() {"Verdana"}
            ctrl.Font.Size = FontUnit.Large
            ctrl.Height = New Unit(34.0, UnitType.Pixel)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl() As Label
            Dim ctrl As New Label()
            Me.lbl = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent2(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            ' Each call takes a slice (offset, length) of the string resource set in
            ' FrameworkInitialize. The slices run end to end: 0+297=297, 297+712=1009,
            ' 1009+486=1495, and 1495+265 ends at 1760. Every offset must equal the previous
            ' offset plus length.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 297, True))
            parser.AddParsedSubObject(Me.__BuildControlLabel4())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(297, 712, True))
            parser.AddParsedSubObject(Me.__BuildControlLabel1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                        <td align=""left"" style=""width: 60%"">" & vbCrLf & "                                            "))
            parser.AddParsedSubObject(Me.__BuildControltxtUsuario())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            parser.AddParsedSubObject(Me.__BuildControlRFVRFC())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                    </tr>" & vbCrLf & "                                    <tr>" & vbCrLf & "                                        <td align=""right"">" & vbCrLf & "                                            "))
            parser.AddParsedSubObject(Me.__BuildControlLabel2())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                        <td align=""left"">" & vbCrLf & "                                            "))
            parser.AddParsedSubObject(Me.__BuildControltxtContraseña())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            parser.AddParsedSubObject(Me.__BuildControlRFVNumFacturaE1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        </td>" & vbCrLf & "                                    </tr>" & vbCrLf & "                                    <tr>" & vbCrLf & "                                        <td align=""center"" colspan=""2"">" & vbCrLf & "                                            "))
            parser.AddParsedSubObject(Me.__BuildControllblMensaje())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1009, 486, True))
            parser.AddParsedSubObject(Me.__BuildControlbtnEntrar())
            ' This cell is hidden with display none and has the client id "td", so lbl inside it
            ' is not shown unless something changes that style.
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                                    </tr>" & vbCrLf & "                                    <tr>" & vbCrLf & "                                        <td colspan=""2"" style=""display: none"" id=""td"">" & vbCrLf & "                                            "))
            parser.AddParsedSubObject(Me.__BuildControllbl())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1495, 265, True))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As login_aspx)
            __ctrl.Title = ""
            ' The master file is set during tree building, which comes before PreInit ends.
            ' Setting it later would throw.
            __ctrl.MasterPageFile = "~/MasterPage.master"
            Me.InitializeCulture()
            ' The names "head" and "ContentPlaceHolder1" must match ContentPlaceHolder IDs in the
            ' master page, or the content has nowhere to go.
            Me.AddContentTemplate("head", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent2)))
            Dim parser As IParserAccessor = __ctrl
            ' With a master page, markup outside Content controls may be only whitespace, which is
            ' all these two literals hold.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' This is set before __BuildControlTree so that the resource-based literals have a
            ' resource to slice when the content template is instantiated.
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' This marks the request's form, query string and cookies for validation, so
            ' suspicious markup in a field such as txtUsuario raises an exception when that value
            ' is read.
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' This is a fixed value that ASP.NET uses to match this page type with its saved view
            ' state.
            Return -795967284
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
