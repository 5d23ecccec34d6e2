Namespace MinoLix.Web.UI
    ' The base of the site's pages.
    Public Class BasePage
        Inherits System.Web.UI.Page
    End Class
End Namespace
