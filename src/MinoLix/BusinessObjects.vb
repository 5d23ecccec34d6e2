Namespace MinoLix.Web.BusinessObjects
    ''' <summary>
    ''' Serializable because the address popup stores instances in ViewState, which has to serialize
    ''' them between postbacks.
    ''' </summary>
    <Serializable()>
    Public Class UserInformation
        Public Property UserID As Integer
        Public Property FirstName As String
        Public Property LastName As String
        Public Property EmailAddress As String
        ''' <summary>
        ''' Holds the password as typed; only the database hashes it, inside the INSERT in
        ''' SaveUserInformation.
        ''' </summary>
        Public Property Password As String
        Public Property SecurityQuestion As String
        Public Property SecurityQuestionAnswer As String
        Public Property Address As String
        Public Property ApartmentSuite As String
        Public Property City As String
        Public Property State As String
        Public Property Zip As String
        Public Property Phone As String
    End Class

    Public Class UserLogin
        Public Enum Status
            Success
            UserNameOrPasswordNotValid
        End Enum

        Public Property LoginName As String
        Public Property Password As String
        Public Property LoginStatus As Status
    End Class

    ' First name, last name and the result of their validation.
    Public Class Step1ValidationItems
        Public Property FirstName As String
        Public Property LastName As String
        ''' <summary>
        ''' Set by MailInPresenter.ValidatePageData, not by the page; an empty first name gives 0
        ''' rather than -1 because emptiness is tested before the pattern.
        ''' </summary>
        Public Property ValidationResult As Integer
    End Class
End Namespace
