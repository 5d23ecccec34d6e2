Namespace MinoLix.Web.Views
    ''' <summary>
    ''' Every member is write-only: presenters push their results into the page through these
    ''' setters and never read the page's state back.
    ''' </summary>
    Public Interface IMembershipView
        WriteOnly Property LoginUserInformation() As UserInformation
        WriteOnly Property LoginResult() As UserLogin
        WriteOnly Property IsExistingUser() As Boolean
    End Interface

    Public Interface IMailInView
        WriteOnly Property UserUID() As Integer
        WriteOnly Property ValidateData() As Step1ValidationItems
    End Interface

    Public Interface IAddressValidateView
        WriteOnly Property ValidateAddress() As List(Of UserInformation)
    End Interface
End Namespace
