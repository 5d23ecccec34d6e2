Imports MinoLix.Web.Presenters
Imports MinoLix.Web.Views
Imports MinoLix.Web.BusinessObjects
Imports System.Configuration
Imports System.Web
Imports System.Text


Public Class Obsalia_MailInLookup
    Inherits MinoLix.Web.UI.BasePage
    Implements System.Web.SessionState.IRequiresSessionState, IMembershipView, IMailInView, IAddressValidateView

    ''' <summary>
    ''' Server controls from the page markup, hooked up with WithEvents; the validators among them
    ''' feed Page.IsValid, which btnContinue_Click checks only after the name validation and mail-in
    ''' lookup in ValidatePageData have passed.
    ''' </summary>
    Protected WithEvents txtfirstName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBoxWatermarkExtender1 As Global.AjaxControlToolkit.TextBoxWatermarkExtender
    Protected WithEvents RequiredFieldValidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ValidatorCalloutExtender1 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents txtLastName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBoxWatermarkExtender2 As Global.AjaxControlToolkit.TextBoxWatermarkExtender
    Protected WithEvents RequiredFieldValidator2 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ValidatorCalloutExtender2 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents txtEmail As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBoxWatermarkExtender3 As Global.AjaxControlToolkit.TextBoxWatermarkExtender
    Protected WithEvents RequiredFieldValidator3 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ValidatorCalloutExtender3 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents regEmail As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents ValidatorCalloutExtender15 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents txtConfirmEmail As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBoxWatermarkExtender5 As Global.AjaxControlToolkit.TextBoxWatermarkExtender
    Protected WithEvents RequiredFieldValidator5 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ValidatorCalloutExtender5 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents RegularExpressionValidator1 As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents ValidatorCalloutExtender14 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents CompareValidator1 As Global.System.Web.UI.WebControls.CompareValidator
    Protected WithEvents ValidatorCalloutExtender16 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents trEmailConfirm As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents txtPassword As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBoxWatermarkExtender4 As Global.AjaxControlToolkit.TextBoxWatermarkExtender
    Protected WithEvents RequiredFieldValidator4 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ValidatorCalloutExtender4 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents RegularExpressionValidator2 As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents ValidatorCalloutExtender17 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents trEmailPasswword As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents trEmailNote As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents Question As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents RequiredFieldValidator6 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ValidatorCalloutExtender6 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents Answer As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBoxWatermarkExtender6 As Global.AjaxControlToolkit.TextBoxWatermarkExtender
    Protected WithEvents RequiredFieldValidator7 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ValidatorCalloutExtender7 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents trQuestionAnswer As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents trAnswerNote As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents txtAddress As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBoxWatermarkExtender7 As Global.AjaxControlToolkit.TextBoxWatermarkExtender
    Protected WithEvents RequiredFieldValidator8 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ValidatorCalloutExtender8 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents txtAddress2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBoxWatermarkExtender8 As Global.AjaxControlToolkit.TextBoxWatermarkExtender
    Protected WithEvents txtCity As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBoxWatermarkExtender9 As Global.AjaxControlToolkit.TextBoxWatermarkExtender
    Protected WithEvents RequiredFieldValidator9 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ValidatorCalloutExtender9 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents ddlStates As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents RequiredFieldValidator10 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ValidatorCalloutExtender10 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents txtZip As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBoxWatermarkExtender10 As Global.AjaxControlToolkit.TextBoxWatermarkExtender
    Protected WithEvents RequiredFieldValidator11 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ValidatorCalloutExtender11 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    ''' <summary>
    ''' The phone number is entered in three boxes (area, prefix, extension) that are joined with
    ''' hyphens for the lookup and the saved profile, and split on hyphens again when an existing
    ''' user's data is loaded.
    ''' </summary>
    Protected WithEvents area As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents prefix As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents [extension] As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBoxWatermarkExtender12 As Global.AjaxControlToolkit.TextBoxWatermarkExtender
    Protected WithEvents RequiredFieldValidator14 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ValidatorCalloutExtender19 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents RegularExpressionValidator4 As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents ValidatorCalloutExtender22 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents TextBoxWatermarkExtender13 As Global.AjaxControlToolkit.TextBoxWatermarkExtender
    Protected WithEvents RequiredFieldValidator15 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ValidatorCalloutExtender20 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents RegularExpressionValidator5 As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents ValidatorCalloutExtender23 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents TextBoxWatermarkExtender14 As Global.AjaxControlToolkit.TextBoxWatermarkExtender
    Protected WithEvents RequiredFieldValidator16 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents ValidatorCalloutExtender21 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents RegularExpressionValidator6 As Global.System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents ValidatorCalloutExtender24 As Global.AjaxControlToolkit.ValidatorCalloutExtender
    Protected WithEvents btnContinue As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel
    ''' <summary>
    ''' Generic modal dialog that ValidatePageData uses to show the collected validation or lookup
    ''' error text with a single OK button.
    ''' </summary>
    Protected WithEvents ModalPopup As Global.GenericPopup
    ''' <summary>
    ''' Address suggestion popup: ValidateAddressDataEntry opens it with the entered and suggested
    ''' addresses, and it reports the user's choice back through the SelectionMade event.
    ''' </summary>
    Protected WithEvents mpeAddrValidate As Global.Controls_ValidateAddressPopup

    Private _saveCartID As Integer = -1

    ''' <summary>
    ''' Casts the request's profile to the ProfileCommon type so its typed properties can be used.
    ''' </summary>
    Protected ReadOnly Property Profile() As ProfileCommon
        Get
            Return CType(Me.Context.Profile, ProfileCommon)
        End Get
    End Property

    ''' <summary>
    ''' Exposes the HttpApplication that is handling the current request.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As Global.System.Web.HttpApplication
        Get
            Return Me.Context.ApplicationInstance
        End Get
    End Property

#Region "IView Members"

    ' IMembershipView
    Dim membershipPresenter As MembershipPresenter

    ''' <summary>
    ''' Callback from the membership presenter that fills the form with a stored user's data and
    ''' marks the user as existing; a Nothing value marks the user as new and leaves the form as it
    ''' is.
    ''' </summary>
    Public WriteOnly Property LoginUserInformation() As UserInformation Implements IMembershipView.LoginUserInformation
        Set(ByVal value As UserInformation)
            If value IsNot Nothing Then
                txtfirstName.Text = value.FirstName
                txtLastName.Text = value.LastName
                txtEmail.Text = value.EmailAddress
                txtConfirmEmail.Text = value.EmailAddress
                txtAddress.Text = value.Address
                txtAddress2.Text = value.ApartmentSuite
                txtCity.Text = value.City
                ddlStates.SelectedValue = value.State
                txtZip.Text = value.Zip
                ' Splits into at most three parts, so "201-555-0143" fills area, prefix and
                ' extension, while a value without two hyphens, such as "2015550143", gives fewer
                ' parts and leaves the phone boxes unchanged.
                Dim phone() As String = value.Phone.Split(New Char() {"-"c}, 3)
                If phone.Count = 3 Then
                    area.Text = phone(0)
                    prefix.Text = phone(1)
                    [extension].Text = phone(2)
                End If

                ' Stored through the property so it also goes into ViewState, where SaveUserData
                ' reads it for LinkUserToSubmission.
                UserID = value.UserID

                _isExistingUser = True
            Else
                _isExistingUser = False
            End If
        End Set
    End Property

    Public WriteOnly Property LoginResult() As UserLogin Implements IMembershipView.LoginResult
        Set(ByVal value As UserLogin)

        End Set
    End Property

    ''' <summary>
    ''' Read by SaveUserData to choose between logging in and creating an account; only the
    ''' membership presenter callbacks set it, and it defaults to False.
    ''' </summary>
    Private _isExistingUser As Boolean
    Public WriteOnly Property IsExistingUser() As Boolean Implements IMembershipView.IsExistingUser
        Set(ByVal value As Boolean)
            _isExistingUser = value
        End Set
    End Property

    ' IMailInView
    Dim mailinPresenter As MailInPresenter

    ''' <summary>
    ''' Called back by the mail-in presenter with the matched submission record; the value goes to
    ''' UniqueIdentifierID, where ValidatePageData treats 0 or an unchanged -1 as "not found".
    ''' </summary>
    Public WriteOnly Property UserUID() As Integer Implements IMailInView.UserUID
        Set(ByVal value As Integer)
            UniqueIdentifierID = value
        End Set
    End Property

    ''' <summary>
    ''' The mail-in presenter calls this setter during ValidatePageData to pass back the name
    ''' validation result.
    ''' </summary>
    Public WriteOnly Property ValidateData As Step1ValidationItems Implements IMailInView.ValidateData
        Set(ByVal value As Step1ValidationItems)
            LoadValidatedData(value)
        End Set
    End Property


    ''' <summary>
    ''' Presenter for address checking; it answers through the ValidateAddress setter.
    ''' </summary>
    Dim addressValidate As AddressValidatePresenter

    ''' <summary>
    ''' Suggested addresses from the address presenter, set during the AddressValidate call inside
    ''' ValidateAddressDataEntry and compared only by their first entry.
    ''' </summary>
    Private _userInformationList As List(Of UserInformation)
    Public WriteOnly Property ValidateAddress() As System.Collections.Generic.List(Of UserInformation) Implements IAddressValidateView.ValidateAddress
        Set(ByVal value As System.Collections.Generic.List(Of UserInformation))
            _userInformationList = value
        End Set
    End Property
#End Region

    Private _userID As String
    ''' <summary>
    ''' ViewState-backed user ID; the getter falls back to ViewState when the field is still empty,
    ''' so the value survives postbacks.
    ''' </summary>
    Public Property UserID() As String
        Get
            If _userID = "" Then
                _userID = ViewState("UserID")
            End If
            Return _userID
        End Get
        Set(ByVal value As String)
            _userID = value
            ViewState("UserID") = value
        End Set
    End Property

    Private _uniqueIdentifierID As Integer
    ''' <summary>
    ''' ViewState-backed submission ID; the getter reloads from ViewState only when the field is 0,
    ''' and a missing entry converts to 0.
    ''' </summary>
    Public Property UniqueIdentifierID() As Integer
        Get
            If _uniqueIdentifierID = 0 Then
                _uniqueIdentifierID = ViewState("UniqueIdentifierID")
            End If
            Return _uniqueIdentifierID
        End Get
        Set(ByVal value As Integer)
            _uniqueIdentifierID = value
            ViewState("UniqueIdentifierID") = value
        End Set
    End Property

    Private _mailInValidationResult As Integer
    ''' <summary>
    ''' The getter always reads ViewState, so it returns 0 when nothing has been stored on this
    ''' page, and ValidatePageData reports 0 as a general error.
    ''' </summary>
    Public Property MailInValidationResult() As Integer
        Get
            _mailInValidationResult = ViewState("MailInValidationResult")
            Return _mailInValidationResult
        End Get
        Set(ByVal value As Integer)
            _mailInValidationResult = value
            ViewState("MailInValidationResult") = value
        End Set
    End Property

    ''' <summary>
    ''' Page-level error handler that takes the last server error and passes it to the diagnostics
    ''' context with this page's name, so an error e-mail is sent.
    ''' </summary>
    Protected Sub Obsalia_MailInLookup_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Dim objErr As Exception = Server.GetLastError()
        Diagnostics.CurrentContext.PageName = "Obsalia/MailInLookup.aspx"
        Diagnostics.CurrentContext.SendErrorEmail(objErr)
    End Sub

    ''' <summary>
    ''' The presenters are created in Init, before Load and the click handlers, because each one
    ''' receives the page as its view and calls back into the write-only interface properties above.
    ''' </summary>
    Protected Sub Obsalia_MailInLookup_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Me.membershipPresenter = New MembershipPresenter(Me)
        Me.mailinPresenter = New MailInPresenter(Me)
        Me.addressValidate = New AddressValidatePresenter(Me)
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included.
    ''' </summary>
    Protected Sub Obsalia_MailInLookup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Page.Title = ConfigurationManager.AppSettings("WebsiteName") + "Mail In Lookup"

        ' Reset to -1 on every load, so a lookup in ValidatePageData that never calls UserUID
        ' leaves -1 and is treated as "not found" rather than reusing an older ViewState value.
        UniqueIdentifierID = -1

        ' Loads the auto-tab script and hooks the phone boxes so that after three characters in
        ' area or prefix, TabNext receives the next box's client ID to move focus there.
        Page.ClientScript.RegisterClientScriptInclude(Page.GetType(), "Global", Me.ResolveClientUrl("~/Controls/autotab.js"))
        area.Attributes.Add("onKeyDown", "TabNext(this,'down',3)")
        area.Attributes.Add("onKeyUp", "TabNext(this,'up',3,this.form." & prefix.ClientID & ")")
        prefix.Attributes.Add("onKeyDown", "TabNext(this,'down',3)")
        prefix.Attributes.Add("onKeyUp", "TabNext(this,'up',3,this.form." & [extension].ClientID & ")")

    End Sub

    ''' <summary>
    ''' AndAlso short-circuits, so the address check and its popup run only when the name check,
    ''' mail-in lookup and page validators all pass, and data is saved only when all three return
    ''' True.
    ''' </summary>
    Protected Sub btnContinue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnContinue.Click
        If ValidatePageData() = True AndAlso Page.IsValid = True AndAlso ValidateAddressDataEntry() = True Then
            SaveUserData()
            ' Redirecting with False and then calling CompleteRequest ends the request without the
            ' ThreadAbortException that Response.Redirect(url, True) raises.
            HttpContext.Current.Response.Redirect("~/Obsalia/User/Dashboard.aspx", False)
            HttpContext.Current.ApplicationInstance.CompleteRequest()
        End If
    End Sub

    ''' <summary>
    ''' Handles the address popup's result. A chosen address is copied back into the form, but the
    ''' state list is not changed, and the "addressvalidated" flag stays set, so the next Continue
    ''' click skips the comparison once.
    ''' </summary>
    Protected Sub SelectionMade(ByVal sender As Object, ByVal e As AddressArgs) Handles mpeAddrValidate.SelectionMade
        If e.ChosenAddress IsNot Nothing Then
            txtAddress.Text = e.ChosenAddress.Address
            txtAddress2.Text = e.ChosenAddress.ApartmentSuite
            txtCity.Text = e.ChosenAddress.City
            txtZip.Text = e.ChosenAddress.Zip
        Else
            ' Declining the suggestion clears the flag, so the next Continue click compares the
            ' address again and can show the popup again.
            ViewState("addressvalidated") = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sends the entered address to the address presenter and compares the result with what the
    ''' user typed; returns False and opens the suggestion popup when they differ.
    ''' </summary>
    Protected Function ValidateAddressDataEntry() As Boolean
        Dim retVal As Boolean = True
        Dim addresses As New List(Of UserInformation)
        Dim userInt As UserInformation

        userInt = New UserInformation
        userInt.Address = txtAddress.Text.Trim
        userInt.ApartmentSuite = txtAddress2.Text.Trim
        userInt.City = txtCity.Text.Trim
        userInt.State = ddlStates.SelectedItem.Value
        userInt.Zip = txtZip.Text.Trim

        addresses.Add(userInt)
        ' The presenter fills _userInformationList through the ValidateAddress setter during this
        ' call; an empty result is accepted as-is.
        addressValidate.AddressValidate(addresses)
        'get the two information
        If _userInformationList.Count = 0 Then
            ' nobody to compare
            Return True
        Else

            ' ok see if we have already validate
            If ViewState("addressvalidated") IsNot Nothing Then
                ' The flag lets exactly one submission through after the popup has been shown, and
                ' is cleared so any later submission is checked again.
                ViewState("addressvalidated") = Nothing
                Return True
            End If
            ' Address, suite and city are compared case-insensitively, so "12 main st" matches "12
            ' Main St"; zip and state must match exactly, so "12345" does not match "12345-6789".
            If _userInformationList(0).Address.ToLower <> userInt.Address.ToLower Then
                retVal = False
            ElseIf _userInformationList(0).ApartmentSuite.ToLower <> userInt.ApartmentSuite.ToLower Then
                retVal = False
            ElseIf _userInformationList(0).City.ToLower <> userInt.City.ToLower Then
                retVal = False
            ElseIf _userInformationList(0).Zip <> userInt.Zip Then
                retVal = False
            ElseIf _userInformationList(0).State <> userInt.State Then
                retVal = False
            End If

            If retVal = False Then
                ' The popup shows both the entered and the suggested address; setting the flag
                ' means the next Continue click is accepted whether or not the user takes the
                ' suggestion.
                mpeAddrValidate.ShowPopup(userInt, _userInformationList(0))
                ViewState("addressvalidated") = 1
            End If
            Return retVal
        End If
    End Function

    ''' <summary>
    ''' Validates the first and last name through the mail-in presenter, then looks up the mail-in
    ''' submission, gathers any error message and shows it in the modal popup; returns True only
    ''' when there is no error.
    ''' </summary>
    Protected Function ValidatePageData() As Boolean
        Dim errorCount As Integer = 0

        Dim validateItems As Step1ValidationItems              ' first name, last name, and the result of their validation
        Dim errorList As New StringBuilder

        validateItems = New Step1ValidationItems
        validateItems.FirstName = txtfirstName.Text.Trim
        validateItems.LastName = txtLastName.Text.Trim
        ' Starts at 0; the presenter reports its result through the ValidateData setter, which
        ' stores it in MailInValidationResult.
        validateItems.ValidationResult = 0

        mailinPresenter.ValidatePageData(validateItems)


        ' 1 means the names passed, -1 and -2 mean the first or last name held special characters,
        ' and 0 or any other value gives the general message.
        Select Case MailInValidationResult
            Case 0
                errorCount += 1
                errorList.Append("There was an error validating your data.  Please recheck your information and try again.")
            Case 1
                ' success - nothing to report
                mailinPresenter.SearchForMailInUser(txtZip.Text.Trim, area.Text.Trim + "-" + prefix.Text.Trim + "-" + [extension].Text.Trim, txtLastName.Text.Trim)
                ' 0 means the presenter reported no match, and -1 means it never called UserUID
                ' after Load's reset; both show the same "unable to locate" message.
                If UniqueIdentifierID = 0 Then
                    errorList.Append("Sorry! We’re unable to locate your information in our system. Please try again or, if you’d like to speak with the support team, call 1-800-555-0199.")
                    errorCount += 1
                ElseIf UniqueIdentifierID = -1 Then
                    errorList.Append("Sorry! We’re unable to locate your information in our system. Please try again or, if you’d like to speak with the support team, call 1-800-555-0199.")
                    errorCount += 1
                End If
            Case -1
                errorCount += 1
                errorList.Append("There was an error validating your First Name.  Special Characters are not allowed in this field.  Please update your information and try again.")
            Case -2
                errorCount += 1
                errorList.Append("There was an error validating your Last Name.  Special Characters are not allowed in this field.  Please update your information and try again.")
            Case Else
                errorCount += 1
                errorList.Append("There was an error validating your data.  Please recheck your information and try again.")
        End Select


        If errorCount > 0 Then
            ModalPopup.ShowPopup(GenericPopup.PopUpButton.OK, GenericPopup.PopUpIcon.Error, GenericPopup.PopUpWidth.Medium, "Validation Error", errorList.ToString, String.Empty, String.Empty)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Only the numeric result is kept; it goes to ViewState through MailInValidationResult.
    ''' </summary>
    Protected Sub LoadValidatedData(ByVal dataReturn As Step1ValidationItems)
        MailInValidationResult = dataReturn.ValidationResult
    End Sub

    ''' <summary>
    ''' Logs in an existing user or creates a new account from the form, then links that user to the
    ''' matched mail-in submission.
    ''' </summary>
    Protected Sub SaveUserData()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType().Name, "SaveUserData", String.Empty)
        Dim userLogin As New UserLogin
        userLogin.LoginName = txtEmail.Text.Trim
        userLogin.Password = txtPassword.Text.Trim
        'need to see if the user already exists
        userLogin.LoginStatus = UserLogin.Status.UserNameOrPasswordNotValid
        ' The membership presenter answers through the LoginUserInformation and IsExistingUser
        ' setters, which set _isExistingUser and, for a found user, UserID.
        membershipPresenter.GetExistingUserInformation(userLogin)
        If _isExistingUser = True Then
            userLogin.LoginStatus = UserLogin.Status.Success
            membershipPresenter.ExecuteUserLogin(userLogin)
        Else
            ' save user information
            Dim userInfo As New UserInformation
            userInfo.FirstName = txtfirstName.Text.Trim
            userInfo.LastName = txtLastName.Text.Trim
            userInfo.EmailAddress = txtEmail.Text.Trim
            userInfo.Password = txtPassword.Text.Trim
            userInfo.SecurityQuestion = Question.SelectedValue
            userInfo.SecurityQuestionAnswer = Answer.Text.Trim
            userInfo.Address = txtAddress.Text.Trim
            userInfo.ApartmentSuite = txtAddress2.Text.Trim
            userInfo.City = txtCity.Text.Trim
            userInfo.State = ddlStates.SelectedValue
            userInfo.Zip = txtZip.Text.Trim
            ' Same hyphen-joined phone format that LoginUserInformation splits back into three
            ' parts when the user returns.
            userInfo.Phone = area.Text.Trim + "-" + prefix.Text.Trim + "-" + [extension].Text.Trim
            membershipPresenter.SaveUserInformation(userInfo)
        End If
        'need to relate the user to the mail-in code file record that they used to log in
        mailinPresenter.LinkUserToSubmission(UserID, UniqueIdentifierID)

    End Sub
End Class
