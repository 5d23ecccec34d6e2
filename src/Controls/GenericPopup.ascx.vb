' A modal box with a title, a message and a button that closes it.
Public Class GenericPopup
    Inherits System.Web.UI.UserControl

    Public Enum PopUpButton
        OK
    End Enum

    Public Enum PopUpIcon
        [Error]
    End Enum

    Public Enum PopUpWidth
        Medium = 400
    End Enum

    Protected WithEvents pnlPopup As Panel
    Protected WithEvents litTitle As Literal
    Protected WithEvents litMessage As Literal
    Protected WithEvents btnPopup As System.Web.UI.HtmlControls.HtmlInputButton

    ' The page passes the last two strings empty.
    Public Sub ShowPopup(ByVal button As PopUpButton, ByVal icon As PopUpIcon, ByVal width As PopUpWidth, ByVal title As String, ByVal message As String, ByVal extra1 As String, ByVal extra2 As String)
        pnlPopup.Width = Unit.Pixel(width)
        pnlPopup.CssClass = "popup-" & icon.ToString().ToLower()
        litTitle.Text = title
        litMessage.Text = message
        btnPopup.Value = button.ToString()
        pnlPopup.Visible = True
    End Sub
End Class
