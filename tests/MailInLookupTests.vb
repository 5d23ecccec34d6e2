' The Mail-In Lookup page as the site serves it on 127.0.0.1:8080 (started by ../start), and the database behind it.
Public Class MailInLookupTests
    Private Const Site = "http://127.0.0.1:8080/Obsalia/MailInLookup.aspx"
    ''' <summary>
    ''' Redirects aren't followed, so tests can assert the 302 and its Location; the handler also
    ''' keeps cookies between requests, which lets the sign-in cookie reach the dashboard.
    ''' </summary>
    Private ReadOnly _client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
    ''' <summary>
    ''' Body of the last response; the next Post rebuilds its form from it, carrying view state and
    ''' the hidden fields forward.
    ''' </summary>
    Private _page As String

    ' With no fields, fetches the page; else posts it back with the fields the last page holds, changed by the given name-value pairs.
    Private Function Post(ParamArray fields() As String) As HttpResponseMessage
        Dim form As New Dictionary(Of String, String)
        ' Only hidden and text inputs are copied, so password boxes and buttons must be passed in
        ' fields; an input without a value attribute gets an empty string.
        For Each input As Match In Regex.Matches(If(_page, ""), "<input type=""(?:hidden|text)""[^>]*>")
            form(Regex.Match(input.Value, "name=""([^""]*)""").Groups(1).Value) = WebUtility.HtmlDecode(Regex.Match(input.Value, "value=""([^""]*)""").Groups(1).Value)
        Next
        For Each list As Match In Regex.Matches(If(_page, ""), "<select name=""([^""]*)""[\s\S]*?</select>")
            ' Takes the option marked selected; a list with nothing selected posts an empty value.
            form(list.Groups(1).Value) = WebUtility.HtmlDecode(Regex.Match(list.Value, "selected"" value=""([^""]*)""").Groups(1).Value)
        Next
        ' Fields come as name-value pairs and override the scraped values, e.g. ("txtZip",
        ' "54321") replaces whatever the page held.
        For i = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        ' With no fields this is a plain GET, which also replaces _page and so starts a fresh
        ' form.
        Dim response = If(fields.Length = 0, _client.GetAsync(Site).Result, _client.PostAsync(Site, New FormUrlEncodedContent(form)).Result)
        _page = response.Content.ReadAsStringAsync().Result
        Return response
    End Function

    ' Fills in the whole form as a new visitor and presses Continue.
    Private Function PressContinue(ByVal lastName As String, ByVal email As String, Optional ByVal password As String = "secret1", Optional ByVal firstName As String = "John",
                              Optional ByVal zip As String = "12345", Optional ByVal phone As String = "555-123-4567", Optional ByVal address As String = "12 Oak St") As HttpResponseMessage
        ' Fetches first so the postback carries a fresh view state rather than whatever an earlier
        ' test left behind.
        Post()
        ' The phone must have exactly three dash-separated parts, for the area, prefix and
        ' extension boxes.
        Dim parts = phone.Split("-"c)
        Return Post("txtfirstName", firstName, "txtLastName", lastName, "txtEmail", email, "txtConfirmEmail", email, "txtPassword", password,
                    "Question", "In what city were you born?", "Answer", "Boston", "txtAddress", address, "txtCity", "Springfield", "ddlStates", "IL",
                    "txtZip", zip, "area", parts(0), "prefix", parts(1), "extension", parts(2), "btnContinue", "Continue")
    End Function

    Private Shared Function Sql(ByVal query As String, ParamArray values() As Object) As Object
        Using connection As New NpgsqlConnection("Host=127.0.0.1;Database=mailin;Username=mailin;Password=mailin"), command As New NpgsqlCommand(query, connection)
            connection.Open()
            For i = 0 To values.Length - 1
                command.Parameters.AddWithValue("p" & i, values(i))
            Next
            ' A NULL column comes back as DBNull and a query with no row comes back as Nothing,
            ' which the assertions tell apart.
            Return command.ExecuteScalar()
        End Using
    End Function

    ' A new last name of letters only, and a mail-in record for it with ZIP 12345 and phone 555-123-4567.
    Private Shared Function NewSubmission(ByRef id As Integer) As String
        ' Takes ten hex characters of a new GUID and shifts each digit 0-9 up 59 code points into
        ' k-t, so the name passes the page's name pattern and differs on every call.
        Dim name = "Test" & String.Concat(Guid.NewGuid().ToString("N").Take(10).Select(Function(c) If(Char.IsDigit(c), ChrW(AscW(c) + 59), c)))
        id = Sql("INSERT INTO mailin_submissions (last_name, zip, phone) VALUES (@p0, '12345', '555-123-4567') RETURNING id", name)
        Return name
    End Function

    Private Shared Function NewAccount(ByVal email As String) As Integer
        ' Stores secret1 hashed the same way the site does, and no address, so a sign-in with
        ' PressContinue's default password finds this row.
        Return Sql("INSERT INTO accounts (first_name, last_name, email, password_hash, state, phone) VALUES ('Ann', 'Old', @p0, crypt('secret1', gen_salt('bf')), 'IL', '555-000-1111') RETURNING user_id", email)
    End Function

    Private Shared Function LinkedUser(ByVal id As Integer) As Object
        Return Sql("SELECT user_id FROM mailin_submissions WHERE id = @p0", id)
    End Function

    Private Shared Function AccountsWith(ByVal email As String) As Long
        ' count(*) is a bigint, hence Long and the 0L and 1L in the assertions.
        Return Sql("SELECT count(*) FROM accounts WHERE email = @p0", email)
    End Function

    Private Sub AssertSentToDashboard(ByVal response As HttpResponseMessage)
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.Equal("/Obsalia/User/Dashboard.aspx", response.Headers.Location.OriginalString)
        ' The auth cookie must be set; following the redirect with the cookie the client kept must
        ' then get a 200 from the dashboard.
        Assert.Contains(response.Headers.GetValues("Set-Cookie"), Function(cookie) cookie.Contains("AUTH="))
        Assert.Equal(HttpStatusCode.OK, _client.GetAsync(New Uri(New Uri(Site), response.Headers.Location)).Result.StatusCode)
    End Sub

    <Fact>
    Public Sub ShowsTheForm()
        Post()
        Assert.Matches("<title>\s*Obsalia - Mail In Lookup\s*</title>", _page)
        Assert.Contains("Controls/autotab.js", _page)
        Assert.Contains("onKeyUp=""TabNext(this,&#39;up&#39;,3,this.form.prefix)""", _page)
    End Sub

    <Fact>
    Public Sub NewUserIsSignedUpAndLinked()
        Dim id As Integer
        Dim name = NewSubmission(id)
        Dim email = name & "@example.com"
        ' An empty password leaves the visitor on the form with a 200 and creates no account.
        Assert.Equal(HttpStatusCode.OK, PressContinue(name, email, password:="").StatusCode)
        Assert.Equal(0L, AccountsWith(email))
        ' Upper-casing the name checks that the lookup ignores case.
        AssertSentToDashboard(PressContinue(name.ToUpper(), email))
        ' Finds the account only if its stored hash verifies against secret1.
        Dim userID = Sql("SELECT user_id FROM accounts WHERE email = @p0 AND password_hash = crypt('secret1', password_hash)", email)
        Assert.NotNull(userID)
        Assert.Equal(userID, LinkedUser(id))
    End Sub

    <Fact>
    Public Sub ExistingUserIsSignedInAndLinked()
        Dim id As Integer
        Dim name = NewSubmission(id)
        Dim email = name & "@example.com"
        Dim userID = NewAccount(email)
        AssertSentToDashboard(PressContinue(name, email))
        Assert.Equal(userID, LinkedUser(id))
        Assert.Equal(1L, AccountsWith(email))
    End Sub

    <Theory>
    <InlineData("54321", "555-123-4567")>
    <InlineData("12345", "555-123-0000")>
    Public Sub NoMatchingRecordIsReported(ByVal zip As String, ByVal phone As String)
        Dim id As Integer
        Dim name = NewSubmission(id)
        PressContinue(name, name & "@example.com", zip:=zip, phone:=phone)
        Assert.Contains("unable to locate your information", _page)
        Assert.Equal(0L, AccountsWith(name & "@example.com"))
    End Sub

    <Theory>
    <InlineData("J0hn", "", "validating your First Name")>
    <InlineData("John", "1", "validating your Last Name")>
    <InlineData("", "", "There was an error validating your data")>
    Public Sub NamesAreChecked(ByVal firstName As String, ByVal lastNameSuffix As String, ByVal message As String)
        Dim id As Integer
        Dim name = NewSubmission(id) & lastNameSuffix
        PressContinue(name, name & "@example.com", firstName:=firstName)
        Assert.Contains(message, _page)
        Assert.Equal(0L, AccountsWith(name & "@example.com"))
    End Sub

    <Fact>
    Public Sub ChosenVerifiedAddressFillsTheForm()
        Dim id As Integer
        Dim name = NewSubmission(id)
        Dim email = name & "@example.com"
        PressContinue(name, email, address:="12 Oak Street")
        ' The service upper-cases the address and turns STREET into ST; the empty apartment is
        ' dropped from the description, so no double comma appears.
        Assert.Contains("12 OAK ST, SPRINGFIELD, IL 12345", _page)
        ' The user control's buttons post under its id, then a $ separator.
        Post("mpeAddrValidate$btnVerified", "Use")
        Assert.Contains("value=""12 OAK ST""", _page)
        ' The password box isn't scraped, so it is sent again along with Continue.
        AssertSentToDashboard(Post("txtPassword", "secret1", "btnContinue", "Continue"))
        Assert.Equal("12 OAK ST", Sql("SELECT address FROM accounts WHERE email = @p0", email))
    End Sub

    <Fact>
    Public Sub ClosingTheAddressPopupAsksAgain()
        Dim id As Integer
        Dim name = NewSubmission(id)
        PressContinue(name, name & "@example.com", address:="12 Oak Street")
        Post("mpeAddrValidate$btnClose", "Close")
        Post("txtPassword", "secret1", "btnContinue", "Continue")
        Assert.Contains("Please choose your address", _page)
        Assert.Equal(0L, AccountsWith(name & "@example.com"))
    End Sub

    ' A wrong password for an existing login name fails on the unique login name; the error is mailed.
    <Fact>
    Public Sub WrongPasswordLinksNothingAndMailsTheError()
        Dim id As Integer
        Dim name = NewSubmission(id)
        Dim email = name & "@example.com"
        NewAccount(email)
        ' The failure comes back as a 500 response, not as a message on the page.
        Assert.Equal(HttpStatusCode.InternalServerError, PressContinue(name, email, password:="wrong1").StatusCode)
        ' user_id stays NULL and reads back as DBNull, so the submission wasn't linked.
        Assert.IsType(Of DBNull)(LinkedUser(id))
        ' The SMTP log sits four directories above the test binaries, under run.
        Dim mail = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../run/smtp.log"))
        ' Checks that the mail names the page, carries the PostgreSQL exception, and that the key
        ' detail names the email column with this address.
        Assert.Matches("Page: Obsalia/MailInLookup.aspx\s+Npgsql.PostgresException[\s\S]*\(email\)=\(" & name, mail)
    End Sub
End Class
