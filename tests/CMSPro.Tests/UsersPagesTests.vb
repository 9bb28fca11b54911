''' <summary>
''' The user pages (users/*.aspx) through the running site: list with search and completions,
''' delete of the checked rows, add with role rows (also as a popup), edit and view. Each test
''' works on users of its own, found in the list by a search for their names.
''' </summary>
<Collection("Site")>
Public Class UsersPagesTests

    Private ReadOnly _site As SiteFixture
    Private ReadOnly _s As WebSession

    ''' <summary>
    ''' A fresh instance and session per test, signed in as admin. Users made by earlier tests
    ''' remain in the shared database, so each test uses names of its own.
    ''' </summary>
    Public Sub New(ByVal site As SiteFixture)
        _site = site
        _s = site.NewSession()
        _s.SignIn("admin", "admin")
    End Sub

    ' A new user (user name = last name = name, password "pw") with the given role rows
    ' ("RoleID/ProjectID"). Returns the user's id.
    Private Function NewUser(ByVal name As String, ByVal ParamArray roles() As String) As String
        ' The new id is kept in the temporary table u because last_insert_rowid() changes after
        ' every UserRoles insert. IF NOT EXISTS and DELETE cope with a table left over on the
        ' connection. name is pasted in unquoted, so it must not contain a single quote.
        Dim sql As String = "INSERT INTO users (UserName, email, FirstName, LastName, password) VALUES ('" & name &
            "', '" & name & "@example.com', 'Test', '" & name & "', 'pw'); CREATE TEMP TABLE IF NOT EXISTS u (id); DELETE FROM u; INSERT INTO u VALUES (last_insert_rowid());"
        For Each role As String In roles
            ' A role "3/1" becomes "3, 1" in the SELECT list, that is RoleID 3 and ProjectID 1,
            ' for the id stored in u.
            sql &= " INSERT INTO UserRoles (UserID, RoleID, ProjectID) SELECT id, " & role.Replace("/", ", ") & " FROM u;"
        Next
        Return _site.Scalar(sql & " SELECT id FROM u;")
    End Function

    Private Function RolesOf(ByVal userId As String) As String
        ' The same pairs as in the other tests, here separated by spaces, e.g. "3/1 4/2". It is
        ' Nothing when the user has no role rows.
        Return _site.Scalar("SELECT group_concat(r, ' ') FROM (SELECT RoleID || '/' || ProjectID AS r FROM UserRoles WHERE UserID = " & userId & " ORDER BY UserRoleID)")
    End Function

    Private Sub Search(ByVal text As String)
        ' Fills the search box and posts a click on the search LinkButton, so the users list must
        ' be the current page.
        _s.Submit("UsersSearchArea", text, "__EVENTTARGET", "UsersSearchButton$Button", "__EVENTARGUMENT", "")
    End Sub

    Private Sub ClickButton(ByVal id As String)
        ' id is the control name without its "$Button" suffix, e.g. "CancelButton".
        _s.Submit("__EVENTTARGET", id & "$Button", "__EVENTARGUMENT", "")
    End Sub

    Private Function Alert() As String
        ' Reads only the first alert("...") in the page and returns Nothing when there is none. A
        ' message that contains a double quote is not matched.
        Dim m As Match = Regex.Match(_s.Html, "alert\(""([^""]*)""\)")
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function

    <Fact>
    Public Sub ListShowsTheDemoUsersAndASearchNarrowsIt()
        _s.Get("users/ShowUsersTablePage.aspx")
        For Each shown As String In {"Alice Admin", "manager@example.com", ">editor<", "Oscar Owner"}
            Assert.Contains(shown, _s.Html)
        Next
        Search("manag")
        Assert.Contains("Mark Manager", _s.Html)
        Assert.DoesNotContain("Oscar Owner", _s.Html)
        ' The search text is rendered back into the box.
        Assert.Contains("value=""manag""", _s.Html)
        Assert.Contains("CMSProAutoComplete(""UsersSearchArea"", ""GetAutoCompletionList_UsersSearchArea""", _s.Html)
        ' The completion method is called directly, and the reply is the JSON object with the "d"
        ' member that ASP.NET page methods return. Here "osc" yields the one matching full name.
        Assert.Equal("{""d"":[""Oscar Owner""]}", _s.PageMethod("users/ShowUsersTablePage.aspx", "GetAutoCompletionList_UsersSearchArea", "{""prefixText"":""osc"",""count"":10}"))
    End Sub

    <Fact>
    Public Sub DeleteSelectedRemovesTheCheckedUsersAndAsksForASelectionFirst()
        ' The shared prefix "delsel" makes a single search list exactly these three users.
        Dim first As String = NewUser("delsela"), second As String = NewUser("delselb"), kept As String = NewUser("delselc")
        _s.Get("users/ShowUsersTablePage.aspx")
        Search("delsel")
        ' With no box checked, the delete click only raises an alert and the rows stay.
        _s.ClickImage("UsersDeleteButton")
        Assert.Equal("Please select a record first.", Alert())
        Assert.Contains(">delsela<", _s.Html)
        Dim boxes As List(Of String) = _s.FieldNames("UsersRecordRowSelection")
        ' One checkbox per listed row, in page order. The first two are taken to be delsela and
        ' delselb, which the asserts below confirm.
        Assert.Equal(3, boxes.Count)
        ' The checked boxes and the image click go in one post, as a browser sends them.
        _s.Submit(boxes(0), "on", boxes(1), "on", _s.FieldName("UsersDeleteButton") & ".x", "1")
        Assert.Equal("0", _site.Scalar("SELECT count(*) FROM users WHERE UserID IN (" & first & ", " & second & ")"))
        Assert.Equal("1", _site.Scalar("SELECT count(*) FROM users WHERE UserID = " & kept))
        Assert.DoesNotContain(">delsela<", _s.Html)
        Assert.Contains(">delselc<", _s.Html)
    End Sub

    <Fact>
    Public Sub AUserAddedWithTwoRoleRowsIsStoredWithBothAndCanSignIn()
        _s.Get("users/ShowUsersTablePage.aspx")
        _s.ClickImage("UsersNewButton")
        Assert.EndsWith("users/AddUsersPage.aspx", _s.Url.ToString())
        _s.ClickImage("UserRolesAddButton")
        ' Each click adds one role row. After two clicks FieldNames returns two ProjectID and two
        ' RoleID names, in row order.
        _s.ClickImage("UserRolesAddButton")
        Dim projects As List(Of String) = _s.FieldNames("ProjectID"), roles As List(Of String) = _s.FieldNames("RoleID")
        ' Each row's fields are set by their full names: row 0 gets project 1 with role 3, and row
        ' 1 gets project 2 with role 4.
        _s.Submit("UserName1", "addtwo", "password", "addpw", "email", "addtwo@example.com", "FirstName", "Ada", "LastName", "Addtwo",
                  projects(0), "1", roles(0), "3", projects(1), "2", roles(1), "4", "__EVENTTARGET", "SaveButton$Button", "__EVENTARGUMENT", "")
        Assert.EndsWith("users/ShowUsersTablePage.aspx", _s.Url.ToString())
        ' The query also checks that fullname was stored as "FirstName LastName".
        Dim id As String = _site.Scalar("SELECT UserID FROM users WHERE UserName = 'addtwo' AND password = 'addpw' AND fullname = 'Ada Addtwo'")
        Assert.NotNull(id)
        Assert.Equal("3/1 4/2", RolesOf(id))
        ' A separate session has its own cookie container, so signing in as the new user leaves
        ' admin's session untouched.
        Dim newUser As WebSession = _site.NewSession()
        newUser.SignIn("addtwo", "addpw")
        newUser.Get("users/ShowUsersTablePage.aspx")
        Assert.Contains("Signed in as Ada Addtwo", newUser.Html)
    End Sub

    <Fact>
    Public Sub AddRefusesMissingFieldsAndStoresNothing()
        _s.Get("users/AddUsersPage.aspx")
        _s.ClickImage("UserRolesAddButton")
        ' Only the user name is filled in, beside one empty role row, so every missing field is
        ' reported and nothing is stored.
        _s.Submit("UserName1", "addmissing", "__EVENTTARGET", "SaveButton$Button", "__EVENTARGUMENT", "")
        For Each message As String In {"Please enter a password.", "Please enter a first name.", "Please select a project for each role row."}
            Assert.Contains(message, _s.Html)
        Next
        Assert.Equal("0", _site.Scalar("SELECT count(*) FROM users WHERE UserName = 'addmissing'"))
    End Sub

    <Fact>
    Public Sub AddAsPopupPutsTheNewUserIntoTheOpenersListAndCloses()
        ' With Target and DFKA in the query, a save answers with a script that hands the Target
        ' field name, the new id and the display text to the opener and then closes the window, as
        ' the asserts below check.
        _s.Get("users/AddUsersPage.aspx?Target=ContentSectionsRecordControl%24ContentOwner&DFKA=fullname")
        _s.Submit("UserName1", "popup", "password", "pw", "FirstName", "Pop", "LastName", "Upuser", "__EVENTTARGET", "SaveButton$Button", "__EVENTARGUMENT", "")
        Dim id As String = _site.Scalar("SELECT UserID FROM users WHERE UserName = 'popup'")
        Assert.Contains("(""ContentSectionsRecordControl$ContentOwner"", """ & id & """, ""Pop Upuser"");", _s.Html)
        Assert.Contains("window.close();", _s.Html)
    End Sub

    <Fact>
    Public Sub EditChangesTheNameAndRemovesARoleRowOnSaveNotOnCancel()
        ' Two role rows, so the edit page shows two delete buttons.
        Dim id As String = NewUser("editme", "3/1", "4/2")
        _s.Get("users/ShowUsersTablePage.aspx")
        Search("editme")
        _s.ClickImage("UsersRowEditButton")
        Assert.Contains("users/EditUsersPage.aspx?Users=", _s.Url.ToString())
        ' Deletes the second role row on the form only. Cancel drops the change, so both stored
        ' rows remain.
        _s.Submit(_s.FieldNames("UserRolesRowDeleteButton")(1) & ".x", "1")
        ClickButton("CancelButton")
        Assert.Equal("3/1 4/2", RolesOf(id))
        ' Reloads the edit page by id so the second attempt starts from the stored rows.
        _s.Get("users/EditUsersPage.aspx?Users=" & id)
        _s.Submit(_s.FieldNames("UserRolesRowDeleteButton")(1) & ".x", "1")
        Assert.Single(_s.FieldNames("ProjectID"))
        ' An empty password is posted and the stored "pw" stays, as the next check shows. The row
        ' removal is written only now, on save.
        _s.Submit("FirstName", "Edited", "password", "", "__EVENTTARGET", "SaveButton$Button", "__EVENTARGUMENT", "")
        Assert.EndsWith("users/ShowUsersTablePage.aspx", _s.Url.ToString())
        ' fullname becomes "Edited editme": the new first name with the unchanged last name.
        Assert.Equal("Edited editme/pw", _site.Scalar("SELECT fullname || '/' || password FROM users WHERE UserID = " & id))
        Assert.Equal("3/1", RolesOf(id))
    End Sub

    <Fact>
    Public Sub ViewListsTheUsersRolesAndSectionsAndLinksToTheEditPage()
        _s.Get("users/ShowUsersTablePage.aspx")
        Search("owner")
        ' ClickImage takes the first matching button, which is the first row of the search result.
        _s.ClickImage("UsersRowViewButton")
        Assert.Contains("users/ShowUsersPage.aspx?Users=", _s.Url.ToString())
        ' The user holds the same role in two projects, so the role name appears twice.
        Assert.Equal(2, Regex.Matches(_s.Html, ">Content Owner<").Count)
        For Each shown As String In {"Demo Corporate Site</a>", "Demo Product Catalogue</a>", "About Us", "Products", "owner@example.com"}
            Assert.Contains(shown, _s.Html)
        Next
        Assert.DoesNotContain("Home Page", _s.Html)
        _s.ClickImage("UsersDialogEditButton")
        Assert.Contains("users/EditUsersPage.aspx?Users=", _s.Url.ToString())
        ' The edit page opens filled in with the user's first name.
        Assert.Contains("value=""Oscar""", _s.Html)
    End Sub

End Class
