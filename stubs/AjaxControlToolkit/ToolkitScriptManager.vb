' Stand-in for AjaxControlToolkit's ToolkitScriptManager (the toolkit is served by no package
' registry). ASP.NET's ScriptManager already combines the scripts of its CompositeScript.
Namespace AjaxControlToolkit
    Public Class ToolkitScriptManager
        Inherits ScriptManager
    End Class
End Namespace
