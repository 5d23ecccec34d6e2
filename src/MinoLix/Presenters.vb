Namespace MinoLix.Web.Presenters
    ' Commands on the site's database, named MailIn in Web.config, with values as parameters @p0, @p1, ...
    Friend Module Database
        ''' <summary>
        ''' Opens the connection before returning, so the caller owns both command and connection
        ''' and must dispose the connection, as Run and GetExistingUserInformation do by naming it
        ''' in their Using blocks.
        ''' </summary>
        Function NewCommand(ByVal sql As String, ParamArray values() As Object) As NpgsqlCommand
            Dim connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("MailIn").ConnectionString)
            connection.Open()
            Dim command As New NpgsqlCommand(sql, connection)
            For i = 0 To values.Length - 1
                command.Parameters.AddWithValue("p" & i, values(i))
            Next
            Return command
        End Function

        Function Run(ByVal sql As String, ParamArray values() As Object) As Object
            Using command = NewCommand(sql, values), connection = command.Connection
                ' ExecuteScalar returns the first column of the first row, or Nothing when there
                ' is no row; disposing the connection closes it after each statement.
                Return command.ExecuteScalar()
            End Using
        End Function
    End Module

    Public Class MailInPresenter
        Private ReadOnly _view As IMailInView

        Public Sub New(ByVal view As IMailInView)
            _view = view
        End Sub

        ' ValidationResult: 1 valid, -1 first name, -2 last name, 0 a name is empty.
        Public Sub ValidatePageData(ByVal items As Step1ValidationItems)
            ' Allows only letters, spaces, periods, apostrophes and hyphens; the anchors make a
            ' single digit anywhere fail, so "J0hn" gives -1.
            Dim name As New Regex("^[A-Za-z .'-]+$")
            ' In VB, = "" is also true for Nothing, so a missing name counts as empty and is
            ' reported before the pattern is tried.
            If items.FirstName = "" OrElse items.LastName = "" Then
                items.ValidationResult = 0
            ElseIf Not name.IsMatch(items.FirstName) Then
                items.ValidationResult = -1
            ElseIf Not name.IsMatch(items.LastName) Then
                items.ValidationResult = -2
            Else
                items.ValidationResult = 1
            End If
            _view.ValidateData = items
        End Sub

        Public Sub SearchForMailInUser(ByVal zip As String, ByVal phone As String, ByVal lastName As String)
            ' ZIP and phone must match exactly and the last name ignores case, so "SMITH" finds a
            ' row saved as "Smith"; if several rows match, the lowest id wins; if none match, Run
            ' returns Nothing and the view gets 0.
            _view.UserUID = If(Run("SELECT id FROM mailin_submissions WHERE zip = @p0 AND phone = @p1 AND lower(last_name) = lower(@p2) ORDER BY id LIMIT 1", zip, phone, lastName), 0)
        End Sub

        Public Sub LinkUserToSubmission(ByVal userID As Integer, ByVal id As Integer)
            Run("UPDATE mailin_submissions SET user_id = @p0 WHERE id = @p1", userID, id)
        End Sub
    End Class

    Public Class MembershipPresenter
        Private ReadOnly _view As IMembershipView

        Public Sub New(ByVal view As IMembershipView)
            _view = view
        End Sub

        Public Sub GetExistingUserInformation(ByVal login As UserLogin)
            Dim user As UserInformation = Nothing
            ' crypt, given the stored hash as its salt, hashes the supplied password the same way,
            ' so a row comes back only when the email (case-blind) and the password both match.
            Using command = NewCommand("SELECT user_id, first_name, last_name, email, address, apartment_suite, city, state, zip, phone FROM accounts WHERE lower(email) = lower(@p0) AND password_hash = crypt(@p1, password_hash)", login.LoginName, login.Password),
                  connection = command.Connection, reader = command.ExecuteReader()
                If reader.Read() Then
                    user = New UserInformation With {.UserID = reader(0), .FirstName = reader(1), .LastName = reader(2), .EmailAddress = reader(3),
                        .Address = reader(4), .ApartmentSuite = reader(5), .City = reader(6), .State = reader(7), .Zip = reader(8), .Phone = reader(9)}
                End If
            End Using
            _view.LoginUserInformation = user
            ' A wrong password and an unknown email end the same way: no row, so the view gets
            ' Nothing and False.
            _view.IsExistingUser = user IsNot Nothing
        End Sub

        Public Sub ExecuteUserLogin(ByVal login As UserLogin)
            ' Issues the forms-authentication cookie without checking the password, so callers
            ' must have verified it first; False makes the cookie last only for the browser
            ' session.
            FormsAuthentication.SetAuthCookie(login.LoginName, False)
            _view.LoginResult = login
        End Sub

        ' Stores a new account, its password hashed with pgcrypto, and signs the user in.
        Public Sub SaveUserInformation(ByVal user As UserInformation)
            ' gen_salt('bf') gives each password its own bcrypt salt; RETURNING user_id makes the
            ' scalar result the new key, which is written back into the object the view then
            ' receives.
            user.UserID = Run("INSERT INTO accounts (first_name, last_name, email, password_hash, security_question, security_answer, address, apartment_suite, city, state, zip, phone) " &
                "VALUES (@p0, @p1, @p2, crypt(@p3, gen_salt('bf')), @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11) RETURNING user_id",
                user.FirstName, user.LastName, user.EmailAddress, user.Password, user.SecurityQuestion, user.SecurityQuestionAnswer,
                user.Address, user.ApartmentSuite, user.City, user.State, user.Zip, user.Phone)
            _view.LoginUserInformation = user
            ExecuteUserLogin(New UserLogin With {.LoginName = user.EmailAddress, .Password = user.Password, .LoginStatus = UserLogin.Status.Success})
        End Sub
    End Class

    Public Class AddressValidatePresenter
        Private ReadOnly _view As IAddressValidateView

        Public Sub New(ByVal view As IAddressValidateView)
            _view = view
        End Sub

        ' Hands back the addresses that the postal service verifies.
        Public Sub AddressValidate(ByVal addresses As List(Of UserInformation))
            Dim service As New PostalAddressService
            Dim verified As New List(Of UserInformation)
            For Each address In addresses
                Dim answer = service.Verify(address)
                ' Addresses the service can't verify are dropped, so the list can be shorter than
                ' the input and positions no longer match; an empty input gives an empty list.
                If answer IsNot Nothing Then verified.Add(answer)
            Next
            _view.ValidateAddress = verified
        End Sub
    End Class
End Namespace
