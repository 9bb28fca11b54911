''' <summary>
''' Over HTTP: signing in, the page-level access check and the menu.
''' </summary>
<Collection("Site")>
Public Class SignInTests

    Private ReadOnly _site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        _site = site
    End Sub

    Private Shared Sub SubmitSignIn(ByVal web As WebSession, ByVal userName As String, ByVal password As String)
        ' The button's value is posted along with the fields, so the server sees a click on it.
        web.Submit(web.FieldName("UserName"), userName, web.FieldName("Password"), password, web.FieldName("SignInButton"), "Sign in")
    End Sub

    <Fact>
    Public Sub AnAnonymousRequestSignsInAndLandsOnThePageAskedFor()
        Dim web As WebSession = _site.NewSession()
        web.Get("Projects/ShowProjectsPage.aspx?Projects=2")
        ' An anonymous request is sent to the sign-in page.
        Assert.Equal("/security/SignIn.aspx", web.Url.AbsolutePath)
        SubmitSignIn(web, "manager", "manager")
        ' After signing in, the browser returns to the page asked for, with its query string
        ' intact.
        Assert.Equal("/Projects/ShowProjectsPage.aspx?Projects=2", web.Url.PathAndQuery)
        Assert.Contains("Demo Product Catalogue", web.Html)
        Assert.Contains("Signed in as Mark Manager", web.Html)
        Assert.Contains("class=""pageFooter""", web.Html)
    End Sub

    <Fact>
    Public Sub AWrongPasswordOrAnEmptyUserNameIsRefusedWithAMessage()
        Dim web As WebSession = _site.NewSession()
        ' "Admin" differs from the password only in case, and it is refused.
        web.SignIn("admin", "Admin")
        Assert.Contains("The user name or password is not correct.", web.Html)
        web.SignIn("", "admin")
        Assert.Contains("Please enter your user name and password.", web.Html)
        web.Get("Projects/ShowProjectsTablePage.aspx")
        ' After both refusals the session is still anonymous, so a list page sends it back to sign
        ' in.
        Assert.Equal("/security/SignIn.aspx", web.Url.AbsolutePath)
    End Sub

    <Fact>
    Public Sub SignInDoesNotReturnToAnotherSite()
        Dim web As WebSession = _site.NewSession()
        ' A protocol-relative RedirectUrl names another host; after signing in, the browser lands
        ' on the project list instead.
        web.Get("security/SignIn.aspx?RedirectUrl=" & Uri.EscapeDataString("//evil.example.com/"))
        SubmitSignIn(web, "editor", "editor")
        Assert.Equal("/Projects/ShowProjectsTablePage.aspx", web.Url.AbsolutePath)
    End Sub

    <Fact>
    Public Sub AfterSignInTheMenuLinksToTheFourListPages()
        Dim web As WebSession = _site.NewSession()
        web.SignIn("owner", "owner")
        ' The lazy pattern takes the first menu list only.
        Dim menu As String = Regex.Match(web.Html, "<ul class=""menu"">.*?</ul>", RegexOptions.Singleline).Value
        For Each page As String In New String() {"Projects/ShowProjectsTablePage.aspx", "ContentSections/ShowContentSectionsTablePage.aspx",
                                                 "users/ShowUsersTablePage.aspx", "UserRoles/ShowUserRolesTablePage.aspx"}
            ' Each link is root-relative.
            Assert.Contains("href=""/" & page & """", menu)
        Next
    End Sub

End Class
