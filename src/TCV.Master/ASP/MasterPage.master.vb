' Builds the ASP.NET control tree of a master page bound to ~/MasterPage.master. The tree has an
' HTML head with a title, a stylesheet and a "head" placeholder, then a body whose server form
' holds a toolkit script manager, bold labels and status images laid out in table cells, and the
' "ContentPlaceHolder1" placeholder. The constructor loads a shared string resource once and
' registers both placeholder names. FrameworkInitialize then points the page at that resource and
' calls __BuildControlTree, which calls the __BuildControl helpers in markup order, so children
' render in the order they are added. Static markup between controls comes from inline literals or
' from offset and length slices of the shared resource.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Each instance serves one master page; the two template fields hold what content pages
    ''' supply, while the two shared fields hold the string resource common to every instance.
    ''' </summary>
    Public Class masterpage_master
        Inherits Global.MasterPage

        ''' <summary>
        ''' Template for the head placeholder; it may be set through Template_head, and is replaced
        ''' from ContentTemplates when __BuildControlhead runs while ContentTemplates is present.
        ''' </summary>
        Private __Template_head As ITemplate
        Private __Template_ContentPlaceHolder1 As ITemplate
        ''' <summary>
        ''' Set once the first constructor has read the resource, so later instances reuse
        ''' __stringResource instead of reading it again.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Resource block that every CreateResourceBasedLiteralControl call slices; it is loaded in
        ''' the constructor, before FrameworkInitialize registers it.
        ''' </summary>
        Private Shared __stringResource As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            ' Identifies the markup file this tree represents; the page's relative URLs are
            ' resolved against the folder of this path.
            Me.AppRelativeVirtualPath = "~/MasterPage.master"
            ' The first instance loads the resource; instances built after the flag is set skip
            ' the read and share the same object.
            If Not masterpage_master.__initialized Then
                masterpage_master.__stringResource = Me.ReadStringResource()
                masterpage_master.__initialized = True
            End If
            ' Registers the placeholder names a content page may fill; the build helpers later
            ' look up ContentTemplates by the IDs "head" and "ContentPlaceHolder1".
            Me.ContentPlaceHolders.Add("head")
            Me.ContentPlaceHolders.Add("contentplaceholder1")
        End Sub

        ''' <summary>
        ''' TemplateInstance.Single means the template is instantiated once, so controls inside it
        ''' can be reached directly; the container type is the master page.
        ''' </summary>
        <TemplateInstance(TemplateInstance.Single), TemplateContainer(GetType(System.Web.UI.MasterPage))>
        Public Overridable Property Template_head() As ITemplate
            Get
                Return Me.__Template_head
            End Get
            Set(ByVal value As ITemplate)
                Me.__Template_head = value
            End Set
        End Property

        ''' <summary>
        ''' Same contract as Template_head, for the body placeholder; a value set here survives only
        ''' if ContentTemplates is Nothing when __BuildControlContentPlaceHolder1 runs.
        ''' </summary>
        <TemplateContainer(GetType(System.Web.UI.MasterPage)), TemplateInstance(TemplateInstance.Single)>
        Public Overridable Property Template_ContentPlaceHolder1() As ITemplate
            Get
                Return Me.__Template_ContentPlaceHolder1
            End Get
            Set(ByVal value As ITemplate)
                Me.__Template_ContentPlaceHolder1 = value
            End Set
        End Property

        ''' <summary>
        ''' Creates the title element with no ID and stores it in titleMaster, giving code-behind a
        ''' handle for setting the title text.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlTitle() As HtmlTitle
            Dim ctrl As HtmlTitle = New HtmlTitle()
            Me.titleMaster = ctrl
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the stylesheet link; rel and type go through IAttributeAccessor because HtmlLink
        ''' exposes only Href as a typed property.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlStyleLink() As HtmlLink
            Dim ctrl As HtmlLink = New HtmlLink()
            ctrl.Href = "Estilo.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
            Return ctrl
        End Function

        ''' <summary>
        ''' Worked cases: if ContentTemplates is Nothing, any template set via Template_head is
        ''' kept; if it is present but has no "head" entry, the field becomes Nothing and a line
        ''' break plus four spaces is rendered instead.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlhead() As ContentPlaceHolder
            Dim ctrl As ContentPlaceHolder = New ContentPlaceHolder()
            Me.head = ctrl
            ctrl.ID = "head"
            If Me.ContentTemplates IsNot Nothing Then
                Me.__Template_head = CType(Me.ContentTemplates("head"), ITemplate)
            End If
            If Me.__Template_head IsNot Nothing Then
                ' Places the content page's controls inside ctrl, so they render at the
                ' placeholder's position within the head.
                Me.InstantiateInContentPlaceHolder(ctrl, Me.__Template_head)
            Else
                Dim parser As IParserAccessor = ctrl
                parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            End If
            Return ctrl
        End Function

        ''' <summary>
        ''' Fixes the head's child order as title, stylesheet, then content-page head markup, so
        ''' rules added by content pages come after Estilo.css and win at equal specificity.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlHtmlHead() As HtmlHead
            ' The string argument is the tag name this element renders.
            Dim ctrl As HtmlHead = New HtmlHead("head")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.__BuildControlTitle())
            parser.AddParsedSubObject(Me.__BuildControlStyleLink())
            parser.AddParsedSubObject(Me.__BuildControlhead())
            Return ctrl
        End Function

        ''' <summary>
        ''' Each script helper returns an unattached reference with a root-based path under
        ''' /tcv/Scripts; unlike the ~/ image URLs these do not follow the application root, so they
        ''' resolve only when the site is served under /tcv.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlScriptJquery() As ScriptReference
            Dim script As ScriptReference = New ScriptReference()
            script.Path = "/tcv/Scripts/jquery.js"
            Return script
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlScriptDataTables() As ScriptReference
            Dim script As ScriptReference = New ScriptReference()
            script.Path = "/tcv/Scripts/jquery.dataTables.min.js"
            Return script
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlScriptJqueryUi() As ScriptReference
            Dim script As ScriptReference = New ScriptReference()
            script.Path = "/tcv/Scripts/jquery-ui-1.8.15.custom.min.js"
            Return script
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlScriptFunciones() As ScriptReference
            Dim script As ScriptReference = New ScriptReference()
            script.Path = "/tcv/Scripts/funciones.js"
            Return script
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlScriptFixFocus() As ScriptReference
            Dim script As ScriptReference = New ScriptReference()
            script.Path = "/tcv/Scripts/FixFocus.js"
            Return script
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlScriptThickbox() As ScriptReference
            Dim script As ScriptReference = New ScriptReference()
            script.Path = "/tcv/Scripts/jquery.thickbox.js"
            Return script
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlScriptFancybox() As ScriptReference
            Dim script As ScriptReference = New ScriptReference()
            script.Path = "/tcv/Scripts/jquery.fancybox-1.3.4.js"
            Return script
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlScriptMaskedInput() As ScriptReference
            Dim script As ScriptReference = New ScriptReference()
            script.Path = "/tcv/Scripts/jquery.maskedinput-1.2.2.min.js"
            Return script
        End Function

        ''' <summary>
        ''' Order here is load order: jquery.js comes first because the plugin scripts after it
        ''' extend jQuery, and moving a plugin above it makes the plugin run before jQuery exists.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControlScripts(ByVal scripts As ScriptReferenceCollection)
            scripts.Add(Me.__BuildControlScriptJquery())
            scripts.Add(Me.__BuildControlScriptDataTables())
            scripts.Add(Me.__BuildControlScriptJqueryUi())
            scripts.Add(Me.__BuildControlScriptFunciones())
            scripts.Add(Me.__BuildControlScriptFixFocus())
            scripts.Add(Me.__BuildControlScriptThickbox())
            scripts.Add(Me.__BuildControlScriptFancybox())
            scripts.Add(Me.__BuildControlScriptMaskedInput())
        End Sub

        ''' <summary>
        ''' Routes the eight references into CompositeScript, so the manager serves them as one
        ''' combined script instead of eight separate requests.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControlCompositeScript(ByVal composite As CompositeScriptReference)
            Me.__BuildControlScripts(composite.Scripts)
        End Sub

        ''' <summary>
        ''' The composite list is filled before the manager is returned, so it is complete by the
        ''' time the form adds the manager.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlToolkitScriptManager1() As AjaxControlToolkit.ToolkitScriptManager
            Dim ctrl As AjaxControlToolkit.ToolkitScriptManager = New AjaxControlToolkit.ToolkitScriptManager()
            Me.ToolkitScriptManager1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "ToolkitScriptManager1"
            Me.__BuildControlCompositeScript(ctrl.CompositeScript)
            Return ctrl
        End Function

        ''' <summary>
        ''' Every label helper follows one pattern: create, store in its member, apply the skin, set
        ''' the ID, make bold; no Text is set here, so each renders empty unless assigned later.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControllblNumEs() As Label
            Dim ctrl As Label = New Label()
            Me.lblNumEs = ctrl
            ' The stylesheet skin is applied first, so the Bold setting below overrides any font
            ' weight the theme gives.
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lblNumEs"
            ctrl.Font.Bold = True
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblRazonSocial() As Label
            Dim ctrl As Label = New Label()
            Me.lblRazonSocial = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lblRazonSocial"
            ctrl.Font.Bold = True
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblClavePemex() As Label
            Dim ctrl As Label = New Label()
            Me.lblClavePemex = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lblClavePemex"
            ctrl.Font.Bold = True
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblFechaArchivoUltimoEnvio() As Label
            Dim ctrl As Label = New Label()
            Me.lblFechaArchivoUltimoEnvio = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lblFechaArchivoUltimoEnvio"
            ctrl.Font.Bold = True
            Return ctrl
        End Function

        ''' <summary>
        ''' Both last-send images start with the same sem-amarillo.png at 20 px; only the height is
        ''' fixed, so the width follows the picture's proportions.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlimgUltimoEnvio1() As Image
            Dim ctrl As Image = New Image()
            Me.imgUltimoEnvio1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "imgUltimoEnvio1"
            ' 20.0R is a Double literal; with UnitType.Pixel it renders as 20px.
            ctrl.Height = New Unit(20.0R, UnitType.Pixel)
            ctrl.ImageUrl = "~/images/sem-amarillo.png"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlimgUltimoEnvio2() As Image
            Dim ctrl As Image = New Image()
            Me.imgUltimoEnvio2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "imgUltimoEnvio2"
            ctrl.Height = New Unit(20.0R, UnitType.Pixel)
            ctrl.ImageUrl = "~/images/sem-amarillo.png"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblFechaEnvioUltimoArchivo() As Label
            Dim ctrl As Label = New Label()
            Me.lblFechaEnvioUltimoArchivo = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lblFechaEnvioUltimoArchivo"
            ctrl.Font.Bold = True
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblRespuestaPEMEXUltimoEnvio() As Label
            Dim ctrl As Label = New Label()
            Me.lblRespuestaPEMEXUltimoEnvio = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lblRespuestaPEMEXUltimoEnvio"
            ctrl.Font.Bold = True
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblFechaArchivoProximoEnvio() As Label
            Dim ctrl As Label = New Label()
            Me.lblFechaArchivoProximoEnvio = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lblFechaArchivoProximoEnvio"
            ctrl.Font.Bold = True
            Return ctrl
        End Function

        ''' <summary>
        ''' Same picture as the last-send images, but 30 px tall, because this cell holds one image
        ''' instead of two.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlimgProximoEnvio() As Image
            Dim ctrl As Image = New Image()
            Me.imgProximoEnvio = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "imgProximoEnvio"
            ctrl.Height = New Unit(30.0R, UnitType.Pixel)
            ctrl.ImageUrl = "~/images/sem-amarillo.png"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblFechaEnvioProximoArchivo() As Label
            Dim ctrl As Label = New Label()
            Me.lblFechaEnvioProximoArchivo = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lblFechaEnvioProximoArchivo"
            ctrl.Font.Bold = True
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblEstatusArchivoProximoEnvio() As Label
            Dim ctrl As Label = New Label()
            Me.lblEstatusArchivoProximoEnvio = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "lblEstatusArchivoProximoEnvio"
            ctrl.Font.Bold = True
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the main placeholder under the same template rules as __BuildControlhead; with no
        ''' template it renders a line break and eight spaces.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlContentPlaceHolder1() As ContentPlaceHolder
            Dim ctrl As ContentPlaceHolder = New ContentPlaceHolder()
            Me.ContentPlaceHolder1 = ctrl
            ctrl.ID = "ContentPlaceHolder1"
            If Me.ContentTemplates IsNot Nothing Then
                Me.__Template_ContentPlaceHolder1 = CType(Me.ContentTemplates("ContentPlaceHolder1"), ITemplate)
            End If
            If Me.__Template_ContentPlaceHolder1 IsNot Nothing Then
                Me.InstantiateInContentPlaceHolder(ctrl, Me.__Template_ContentPlaceHolder1)
            Else
                Dim parser As IParserAccessor = ctrl
                parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            End If
            Return ctrl
        End Function

        ''' <summary>
        ''' Each resource slice starts where the previous one ends: 0+944=944, 944+326=1270,
        ''' 1270+326=1596, 1596+1005=2601, and so on up to 5471+3998=9469, so changing one length
        ''' shifts every later offset.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim ctrl As HtmlForm = New HtmlForm()
            Me.form1 = ctrl
            ctrl.ID = "form1"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            ' The script manager is the first control in the form, ahead of anything in the
            ' placeholder that may rely on it, as ASP.NET AJAX requires.
            parser.AddParsedSubObject(Me.__BuildControlToolkitScriptManager1())
            ' The True argument marks the slice as ASCII-only text.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 944, True))
            parser.AddParsedSubObject(Me.__BuildControllblNumEs())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(944, 326, True))
            parser.AddParsedSubObject(Me.__BuildControllblRazonSocial())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1270, 326, True))
            parser.AddParsedSubObject(Me.__BuildControllblClavePemex())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1596, 1005, True))
            parser.AddParsedSubObject(Me.__BuildControllblFechaArchivoUltimoEnvio())
            ' Inline literals close the date cell and open a three-row cell for the images; they
            ' are not part of the resource, so the next slice still begins at 2601, right after
            ' 1596+1005.
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                                                        <td rowspan=""3"" style=""text-align:center; width:50px"">" & vbCrLf & "                                                            "))
            parser.AddParsedSubObject(Me.__BuildControlimgUltimoEnvio1())
            parser.AddParsedSubObject(New LiteralControl("<br />" & vbCrLf & "                                                            "))
            parser.AddParsedSubObject(Me.__BuildControlimgUltimoEnvio2())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2601, 326, True))
            parser.AddParsedSubObject(Me.__BuildControllblFechaEnvioUltimoArchivo())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2927, 330, True))
            parser.AddParsedSubObject(Me.__BuildControllblRespuestaPEMEXUltimoEnvio())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3257, 1038, True))
            parser.AddParsedSubObject(Me.__BuildControllblFechaArchivoProximoEnvio())
            ' Same cell markup as before the last-send images, with vertical centering added for
            ' the single next-send image.
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                                                        <td rowspan=""3"" style=""text-align:center; width:50px;vertical-align: middle"">" & vbCrLf & "                                                            "))
            parser.AddParsedSubObject(Me.__BuildControlimgProximoEnvio())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4295, 326, True))
            parser.AddParsedSubObject(Me.__BuildControllblFechaEnvioProximoArchivo())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4621, 322, True))
            parser.AddParsedSubObject(Me.__BuildControllblEstatusArchivoProximoEnvio())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4943, 528, True))
            ' Content-page controls render inside form1, after the status labels, so their
            ' postbacks are submitted through this form.
            parser.AddParsedSubObject(Me.__BuildControlContentPlaceHolder1())
            ' The last slice, 3998 characters starting at 5471, carries all markup from the
            ' placeholder to the end of the form.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5471, 3998, True))
            Return ctrl
        End Function

        ''' <summary>
        ''' Wraps the two built sections in fixed literals; the doctype literal is added first so it
        ''' is the first thing written, followed by the head, the body tag, the form, and the
        ''' closing tags.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As masterpage_master)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<!DOCTYPE html>" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(Me.__BuildControlHtmlHead())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            parser.AddParsedSubObject(Me.__BuildControlform1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Offset 0 makes slices count from the start of the shared resource, matching the
            ' first slice, which begins at 0.
            Me.SetStringResourcePointer(masterpage_master.__stringResource, 0)
            Me.__BuildControlTree(Me)
        End Sub
    End Class
End Namespace
