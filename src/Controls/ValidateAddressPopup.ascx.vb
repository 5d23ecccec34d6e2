' The address that the user chose in the address popup, or Nothing when it was closed without a choice.
Public Class AddressArgs
    Inherits EventArgs

    Public Property ChosenAddress As UserInformation
End Class

' Shows the entered and the verified address and lets the user choose one.
Public Class Controls_ValidateAddressPopup
    Inherits System.Web.UI.UserControl

    Public Event SelectionMade(ByVal sender As Object, ByVal e As AddressArgs)

    Protected WithEvents pnlAddress As Panel
    Protected WithEvents litEntered As Literal
    Protected WithEvents litVerified As Literal
    Protected WithEvents btnEntered As Button
    Protected WithEvents btnVerified As Button
    Protected WithEvents btnClose As Button

    Public Sub ShowPopup(ByVal entered As UserInformation, ByVal verified As UserInformation)
        ViewState("entered") = entered
        ViewState("verified") = verified
        litEntered.Text = Describe(entered)
        litVerified.Text = Describe(verified)
        pnlAddress.Visible = True
    End Sub

    Private Shared Function Describe(ByVal address As UserInformation) As String
        Return String.Join(", ", {address.Address, address.ApartmentSuite, address.City, address.State & " " & address.Zip}.Where(Function(part) part <> ""))
    End Function

    Protected Sub Choose(ByVal sender As Object, ByVal e As EventArgs) Handles btnEntered.Click, btnVerified.Click, btnClose.Click
        pnlAddress.Visible = False
        Dim chosen As UserInformation = Nothing
        If sender Is btnEntered Then chosen = ViewState("entered")
        If sender Is btnVerified Then chosen = ViewState("verified")
        RaiseEvent SelectionMade(Me, New AddressArgs With {.ChosenAddress = chosen})
    End Sub
End Class
