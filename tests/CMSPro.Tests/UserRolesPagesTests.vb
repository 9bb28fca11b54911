''' <summary>
''' The user role pages (UserRoles/*.aspx) through the running site: list, add, copy, edit, view
''' and delete. Each test works on a user of its own, whose last name marks its row in the list.
''' </summary>
<Collection("Site")>
Public Class UserRolesPagesTests

    Private ReadOnly _site As SiteFixture
    Private ReadOnly _s As WebSession

    ''' <summary>
    ''' xUnit makes a new instance for every test, so each test gets its own session, with its own
    ''' cookies, signed in as admin, while the running site and its database are shared by the whole
    ''' "Site" collection.
    ''' </summary>
    Public Sub New(ByVal site As SiteFixture)
        _site = site
        _s = site.NewSession()
        _s.SignIn("admin", "admin")
    End Sub

    ' A new user with this last name; with a role, also his user role (Editor of the second demo
    ' project). Returns the user's id.
    Private Function NewUser(ByVal lastName As String, Optional ByVal withRole As Boolean = True) As String
        ' All statements go to the site's database in one Scalar call, so last_insert_rowid()
        ' still refers to the users insert. The INSERTs yield no rows, so the value returned is
        ' MAX(UserID) from the final SELECT. lastName is pasted into the SQL as is, so it must not
        ' contain a single quote.
        Return _site.Scalar("INSERT INTO users (UserName, email, FirstName, LastName, password) VALUES ('" & lastName &
            "', 'x@example.com', 'Test', '" & lastName & "', 'pw');" &
            If(withRole, " INSERT INTO UserRoles (UserID, RoleID, ProjectID) VALUES (last_insert_rowid(), 3, 2);", "") &
            " SELECT MAX(UserID) FROM users;")
    End Function

    Private Function RolesOf(ByVal userId As String) As String
        ' Gives the user's rows as "RoleID/ProjectID" pairs joined by commas in the subquery's
        ' UserRoleID order, e.g. "3/2,4/2". With no rows group_concat yields NULL and Scalar
        ' returns Nothing, which DeleteRemovesTheRow relies on.
        Return _site.Scalar("SELECT group_concat(RoleID || '/' || ProjectID) FROM (SELECT * FROM UserRoles WHERE UserID = " & userId & " ORDER BY UserRoleID)")
    End Function

    ' Shows the whole list on one page (other tests add rows too).
    Private Sub ShowAllRows()
        ' The PageSize and CurrentPage fields are found by the end of their names on the current
        ' page, so the list must already be loaded. The post is a postback on the pager's
        ' PageSizeButton with 1000 rows on page 1.
        _s.Submit(_s.FieldName("PageSize"), "1000", _s.FieldName("CurrentPage"), "1", "__EVENTTARGET", "UserRolesPagination$PageSizeButton", "__EVENTARGUMENT", "")
    End Sub

    ' Clicks the ImageButton buttonId of the list row that shows the user lastName.
    Private Sub ClickRowButton(ByVal lastName As String, ByVal buttonId As String)
        _s.Get("UserRoles/ShowUserRolesTablePage.aspx")
        ShowAllRows()
        ' Cuts the page just before the link that shows lastName. If the name is not on the page,
        ' IndexOf gives -1 and Substring throws.
        Dim before As String = _s.Html.Substring(0, _s.Html.IndexOf(">" & lastName & "</a>"))
        ' Every field whose full name ends in "$" and buttonId. The last one before the cut is
        ' taken as that row's button, which holds while a row's buttons come before its name link.
        Dim buttons As MatchCollection = Regex.Matches(before, "name=""([^""]*\$" & buttonId & ")""")
        ' The click is posted as the button name plus ".x", and Submit adds the matching ".y".
        _s.Submit(buttons(buttons.Count - 1).Groups(1).Value & ".x", "1")
    End Sub

    Private Sub Save(ByVal ParamArray pairs() As String)
        ' The caller's pairs override the values the page already shows. Fields that are not named
        ' keep those values, because Submit starts from FormValues.
        _s.Submit(pairs.Concat({"__EVENTTARGET", "SaveButton$Button", "__EVENTARGUMENT", ""}).ToArray())
    End Sub

    <Fact>
    Public Sub ListShowsTheDemoUserRolesSortedAndLinksToAdd()
        _s.Get("UserRoles/ShowUserRolesTablePage.aspx")
        For Each shown As String In {">Admin</a>", ">Owner</a>", "Content Owner", "Section Manager", ">Demo Product Catalogue</a>"}
            Assert.Contains(shown, _s.Html)
        Next
        _s.ClickLink("ProjectIDLabel1")
        ' After two clicks on the project header the list is expected in descending project name
        ' order, compared case-insensitively.
        _s.ClickLink("ProjectIDLabel1")
        ' The text of each project link whose id contains "_ProjectID_" and a row number, in page
        ' order.
        Dim projects As List(Of String) = Regex.Matches(_s.Html, "_ProjectID_\d+""[^>]*>([^<]*)</a>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
        Assert.Equal(projects.OrderByDescending(Function(p) p, StringComparer.OrdinalIgnoreCase), projects)
        _s.ClickImage("UserRolesNewButton")
        Assert.EndsWith("UserRoles/AddUserRolesPage.aspx", _s.Url.ToString())
    End Sub

    <Fact>
    Public Sub AddedUserRoleAppearsInTheList()
        ' The user starts with no role, so the only row RolesOf can find is the one this form
        ' saves.
        Dim userId As String = NewUser("Addedrole", False)
        _s.Get("UserRoles/AddUserRolesPage.aspx")
        Save("UserId1", userId, "RoleID", "2", "ProjectID", "1")
        ' A successful save redirects to the list. A refused one stays on the add page, as the
        ' next test shows.
        Assert.EndsWith("UserRoles/ShowUserRolesTablePage.aspx", _s.Url.ToString())
        ShowAllRows()
        Assert.Contains(">Addedrole</a>", _s.Html)
        Assert.Equal("2/1", RolesOf(userId))
    End Sub

    <Fact>
    Public Sub UserRoleWithoutUserIsRefused()
        ' The count is taken before the post, so an unchanged count proves nothing was inserted.
        Dim count As String = _site.Scalar("SELECT COUNT(*) FROM UserRoles")
        _s.Get("UserRoles/AddUserRolesPage.aspx")
        Save("RoleID", "2", "ProjectID", "1")
        Assert.Contains("UserRoles/AddUserRolesPage.aspx", _s.Url.ToString())
        Assert.Contains("Please select a user.", _s.Html)
        Assert.Equal(count, _site.Scalar("SELECT COUNT(*) FROM UserRoles"))
    End Sub

    <Fact>
    Public Sub UserAddedMeanwhileByThePopupCanBeChosen()
        _s.Get("UserRoles/AddUserRolesPage.aspx")
        ' The "+" popup adds the new user to the list in the browser: the server never listed him.
        Dim userId As String = NewUser("Popupuser", False)
        ' UserId1 is posted with an id that was not among the options of the page loaded above,
        ' and the assert shows the server stores it all the same.
        Save("UserId1", userId, "RoleID", "4", "ProjectID", "2")
        Assert.Equal("4/2", RolesOf(userId))
    End Sub

    <Fact>
    Public Sub CopyOpensWithTheOriginalsValuesAndSavesANewRow()
        ' With the default role, the user already has the row 3/2, which the copy form is expected
        ' to show.
        Dim userId As String = NewUser("Copiedrole")
        ClickRowButton("Copiedrole", "UserRolesRowCopyButton")
        Assert.Contains("UserRoles/AddUserRolesPage.aspx?UserRoles=", _s.Url.ToString())
        Dim values As Dictionary(Of String, String) = _s.FormValues()
        Assert.Equal({userId, "3", "2"}, {values("UserId1"), values("RoleID"), values("ProjectID")})
        ' Only RoleID changes. User and project keep their prefilled values, so the copy adds 4/2
        ' after the original 3/2.
        Save("RoleID", "4")
        Assert.Equal("3/2,4/2", RolesOf(userId))
    End Sub

    <Fact>
    Public Sub EditIsStored()
        Dim userId As String = NewUser("Editedrole")
        ClickRowButton("Editedrole", "UserRolesRowEditButton")
        Assert.Contains("UserRoles/EditUserRolesPage.aspx?UserRoles=", _s.Url.ToString())
        Save("RoleID", "1", "ProjectID", "1")
        Assert.EndsWith("UserRoles/ShowUserRolesTablePage.aspx", _s.Url.ToString())
        ' The edit replaces the single row rather than adding one, so "1/1" is all that is left.
        Assert.Equal("1/1", RolesOf(userId))
    End Sub

    <Fact>
    Public Sub EditWithoutKeySaysTheParameterIsMissing()
        ' No UserRoles query value is given, so the page has no record to edit.
        _s.Get("UserRoles/EditUserRolesPage.aspx")
        Assert.Contains("missing the required parameter", _s.Html)
    End Sub

    <Fact>
    Public Sub ViewShowsTheUserAndProjectAndLinksToTheUser()
        Dim userId As String = NewUser("Viewedrole")
        ClickRowButton("Viewedrole", "UserRolesRowViewButton")
        Assert.Contains("UserRoles/ShowUserRolesPage.aspx?UserRoles=", _s.Url.ToString())
        For Each shown As String In {">Viewedrole</a>", ">Editor<", ">Demo Product Catalogue</a>", "UserRolesDialogEditButton"}
            Assert.Contains(shown, _s.Html)
        Next
        _s.ClickLink("UserId1")
        ' The view links to the user's page keyed by the plain user id.
        Assert.EndsWith("users/ShowUsersPage.aspx?Users=" & userId, _s.Url.ToString())
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheRow()
        Dim userId As String = NewUser("Deletedrole")
        ClickRowButton("Deletedrole", "UserRolesRowDeleteButton")
        Assert.DoesNotContain(">Deletedrole</a>", _s.Html)
        ' Once the row is gone group_concat gives NULL, so RolesOf returns Nothing.
        Assert.Null(RolesOf(userId))
    End Sub

End Class
