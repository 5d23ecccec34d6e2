' Stand-ins for the two AjaxControlToolkit extenders that the page declares; NuGet serves no
' AjaxControlToolkit. They are plain controls that render nothing, and the markup leaves them out.
Namespace AjaxControlToolkit
    Public Class TextBoxWatermarkExtender
        Inherits System.Web.UI.Control
    End Class

    Public Class ValidatorCalloutExtender
        Inherits System.Web.UI.Control
    End Class
End Namespace
