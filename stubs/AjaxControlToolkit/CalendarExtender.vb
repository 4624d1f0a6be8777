' Stand-in for AjaxControlToolkit's CalendarExtender (the toolkit is served by no package
' registry): a pop-up calendar on its target box, made with the jQuery UI datepicker that the
' site's master page loads, writing the date in the given .NET format.
Namespace AjaxControlToolkit
    Public Class CalendarExtender
        Inherits Control

        Public Property TargetControlID As String
        Public Property Format As String

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Dim Objetivo As Control = NamingContainer.FindControl(TargetControlID)
            ' The datepicker writes yy for a four-digit year and mm for a two-digit month.
            Dim FormatoJQuery As String = Format.Replace("yy", "y").Replace("M", "m")
            writer.Write("<script type=""text/javascript"">$(function () {{ $('#{0}').datepicker({{ dateFormat: '{1}' }}); }});</script>",
                         Objetivo.ClientID, FormatoJQuery)
        End Sub
    End Class
End Namespace
