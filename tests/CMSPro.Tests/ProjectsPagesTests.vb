''' <summary>
''' The four Projects pages over HTTP. Rows a test changes are its own (added through
''' the form or inserted here); the demo projects are only read.
''' </summary>
<Collection("Site")>
Public Class ProjectsPagesTests

    Private ReadOnly _site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        _site = site
    End Sub

    ''' <summary>
    ''' Signing in lands on the project list, so web.Html already holds it when this returns.
    ''' </summary>
    Private Function Admin() As WebSession
        Dim web As WebSession = _site.NewSession()
        web.SignIn("admin", "admin")
        Return web
    End Function

    ' A project of the test's own, by SQL; its ProjectID.
    Private Function NewProject(ByVal name As String) As String
        ' Every project made here has the same URL, so tests can check that it stays unchanged.
        Return _site.Scalar("INSERT INTO Projects (ProjectName, ProjectURL) VALUES ('" & name & "', 'http://own.example.com/'); SELECT last_insert_rowid();")
    End Function

    Private Shared Sub Save(ByVal web As WebSession, ByVal name As String, ByVal url As String)
        ' Posts only the name, the URL and the event target; no __EVENTARGUMENT is sent.
        web.Submit(web.FieldName("ProjectName"), name, web.FieldName("ProjectURL"), url, "__EVENTTARGET", "SaveButton$Button")
    End Sub

    <Fact>
    Public Sub TheListShowsTheDemoProjectsAndSortsAndPagesThem()
        Dim web As WebSession = Admin()
        Assert.Contains("Demo Corporate Site", web.Html)
        Assert.Contains("Demo Product Catalogue", web.Html)
        ' The total shown in a span must equal the number of rows in Projects.
        Assert.Contains(">" & _site.Scalar("SELECT COUNT(*) FROM Projects") & "</span>", web.Html)
        ' The first click on the name header sorts ascending and the second descending, which the
        ' two IndexOf comparisons check.
        web.ClickLink("ProjectNameLabel1")
        Assert.True(web.Html.IndexOf("Demo Corporate Site") < web.Html.IndexOf("Demo Product Catalogue"))
        web.ClickLink("ProjectNameLabel1")
        Assert.True(web.Html.IndexOf("Demo Corporate Site") > web.Html.IndexOf("Demo Product Catalogue"))
        ' Page size 1 on page 1 leaves a single row on each page.
        web.Submit(web.FieldName("PageSize"), "1", web.FieldName("CurrentPage"), "1", "__EVENTTARGET", "ProjectsPagination$PageSizeButton")
        Assert.Single(web.FieldNames("ProjectsRowViewButton"))
        ' The lazy pattern takes the text from the first row's view button to the end of that row,
        ' so the rows of two pages can be compared.
        Dim first As String = Regex.Match(web.Html, "ProjectsRowViewButton.*?</tr>", RegexOptions.Singleline).Value
        web.ClickImage("NextPage")
        Assert.Single(web.FieldNames("ProjectsRowViewButton"))
        Assert.NotEqual(first, Regex.Match(web.Html, "ProjectsRowViewButton.*?</tr>", RegexOptions.Singleline).Value)
    End Sub

    <Fact>
    Public Sub AProjectAddedThroughTheFormAppearsInTheList()
        Dim web As WebSession = Admin()
        web.ClickImage("ProjectsNewButton")
        Save(web, "Added Through The Form", "http://added.example.com/")
        ' After a save the browser is back on the list.
        Assert.Equal("/Projects/ShowProjectsTablePage.aspx", web.Url.AbsolutePath)
        Assert.Contains("Added Through The Form", web.Html)
        Assert.Equal("http://added.example.com/", _site.Scalar("SELECT ProjectURL FROM Projects WHERE ProjectName = 'Added Through The Form'"))
    End Sub

    <Fact>
    Public Sub ASaveWithoutAProjectNameIsRefusedAndStoresNothing()
        Dim web As WebSession = Admin()
        web.Get("Projects/AddProjectsPage.aspx")
        Save(web, "", "http://nameless.example.com/")
        Assert.Contains("Project Name is required.", web.Html)
        ' The URL identifies the refused row, since it has no name.
        Assert.Equal("0", _site.Scalar("SELECT COUNT(*) FROM Projects WHERE ProjectURL = 'http://nameless.example.com/'"))
    End Sub

    <Fact>
    Public Sub TheAddPageOpensAsACopyOfTheProjectGiven()
        Dim web As WebSession = Admin()
        Dim id As String = NewProject("Copied Project")
        ' ?Projects= makes the add page open with that project's values filled in.
        web.Get("Projects/AddProjectsPage.aspx?Projects=" & id)
        Assert.Equal("Copied Project", web.FormValues()(web.FieldName("ProjectName")))
        Save(web, "Copied Project", "http://copy.example.com/")
        ' The save adds a second row with the same name rather than changing the original.
        Assert.Equal("2", _site.Scalar("SELECT COUNT(*) FROM Projects WHERE ProjectName = 'Copied Project'"))
        ' The original row keeps its URL.
        Assert.Equal("http://own.example.com/", _site.Scalar("SELECT ProjectURL FROM Projects WHERE ProjectID = " & id))
    End Sub

    <Fact>
    Public Sub AsAPopupTheAddPagePutsTheNewProjectIntoTheOpenersListAndCloses()
        Dim web As WebSession = Admin()
        ' Target and DFKA make the add page work as a popup.
        web.Get("Projects/AddProjectsPage.aspx?Target=ctl00%24ProjectID&DFKA=ProjectName")
        Save(web, "Popup Project", "http://popup.example.com/")
        Dim id As String = _site.Scalar("SELECT ProjectID FROM Projects WHERE ProjectName = 'Popup Project'")
        ' The answer's script gets the opener's control name, the new id read back by name, and
        ' the shown text, and then closes the window.
        Assert.Contains("})(""ctl00$ProjectID"", """ & id & """, ""Popup Project"");", web.Html)
        Assert.Contains("window.close();", web.Html)
    End Sub

    <Fact>
    Public Sub AnEditIsStored()
        Dim web As WebSession = Admin()
        Dim id As String = NewProject("Before Edit")
        web.Get("Projects/EditProjectsPage.aspx?Projects=" & id)
        Save(web, "After Edit", "http://edited.example.com/")
        Assert.Equal("After Edit|http://edited.example.com/", _site.Scalar("SELECT ProjectName || '|' || ProjectURL FROM Projects WHERE ProjectID = " & id))
    End Sub

    <Fact>
    Public Sub AnEditOverAChangeMadeMeanwhileIsRefused()
        Dim web As WebSession = Admin()
        Dim id As String = NewProject("Edited Twice")
        web.Get("Projects/EditProjectsPage.aspx?Projects=" & id)
        ' The change between loading and saving acts as a second user's edit.
        _site.Scalar("UPDATE Projects SET ProjectURL = 'http://meanwhile.example.com/' WHERE ProjectID = " & id)
        Save(web, "Edited Twice", "http://late.example.com/")
        Assert.Contains("changed by another user", web.Html)
        ' The refused save leaves the value made meanwhile in place.
        Assert.Equal("http://meanwhile.example.com/", _site.Scalar("SELECT ProjectURL FROM Projects WHERE ProjectID = " & id))
        ' A form posted without a button and sent again (F5) shows the stored record; a save from there goes through.
        Dim refused As String = web.Html
        ' A post without a button; then the refused page is restored and posted again, as a
        ' browser resend would.
        web.Submit()
        web.Html = refused
        web.Submit()
        ' The form now shows the stored record, so the next save is made over the current value
        ' and is stored.
        Assert.Contains("http://meanwhile.example.com/", web.Html)
        Save(web, "Edited Twice", "http://late.example.com/")
        Assert.Equal("http://late.example.com/", _site.Scalar("SELECT ProjectURL FROM Projects WHERE ProjectID = " & id))
    End Sub

    <Fact>
    Public Sub TheViewShowsTheProjectsSectionsAndUserRoles()
        Dim web As WebSession = Admin()
        Dim id As String = NewProject("Viewed Project")
        ' Adds one section and one user role for the new project, so each total on the view must
        ' be 1.
        _site.Scalar("INSERT INTO ContentSections (ProjectID, SectionName, ContentOwner) VALUES (" & id & ", 'Own Section', 3)")
        _site.Scalar("INSERT INTO UserRoles (UserID, RoleID, ProjectID) VALUES (4, 2, " & id & ")")
        web.Get("Projects/ShowProjectsPage.aspx?Projects=" & id)
        Assert.Contains("Viewed Project", web.Html)
        Assert.Contains("Own Section", web.Html)
        Assert.Contains("Eve Editor", web.Html)
        Assert.Contains("Section Manager", web.Html)
        Assert.Contains("id=""ContentSectionsTotalItems"">1<", web.Html)
        Assert.Contains("id=""UserRolesTotalItems"">1<", web.Html)
        ' The view's edit button leads to the edit page.
        web.ClickImage("ProjectsDialogEditButton")
        Assert.Equal("/Projects/EditProjectsPage.aspx", web.Url.AbsolutePath)
    End Sub

    <Fact>
    Public Sub ANameOfExactly100CharactersIsShownWholeOnTheView()
        ' Exactly 100 characters must be shown whole, with no "..." added.
        Dim name As String = New String("n"c, 100)
        Dim web As WebSession = Admin()
        web.Get("Projects/ShowProjectsPage.aspx?Projects=" & NewProject(name))
        Assert.Contains(name & "<", web.Html)
        Assert.DoesNotContain(name & "...", web.Html)
    End Sub

    <Fact>
    Public Sub ADeleteRemovesTheRow()
        Dim web As WebSession = Admin()
        Dim id As String = NewProject("To Be Deleted")
        web.Get("Projects/ShowProjectsTablePage.aspx")
        Dim buttons As List(Of String) = web.FieldNames("ProjectsRowDeleteButton")
        ' Picks the last delete button that appears in the HTML before the project's name, which
        ' is the button on that row; with buttons at offsets 100, 300 and 500 and the name at 350
        ' it picks 300.
        Dim row As String = buttons.FindLast(Function(b) web.Html.IndexOf(b) < web.Html.IndexOf("To Be Deleted"))
        web.Submit(row & ".x", "1")
        Assert.DoesNotContain("To Be Deleted", web.Html)
        Assert.Equal("0", _site.Scalar("SELECT COUNT(*) FROM Projects WHERE ProjectID = " & id))
    End Sub

    <Fact>
    Public Sub ADeleteOfAProjectWithSectionsIsRefusedAndKeepsTheRow()
        Dim web As WebSession = Admin()
        Dim id As String = NewProject("Still Has Sections")
        ' A section that refers to the project makes the delete fail.
        _site.Scalar("INSERT INTO ContentSections (SectionName, ProjectID, ContentOwner) VALUES ('Kept Section', " & id & ", 1)")
        web.Get("Projects/ShowProjectsTablePage.aspx")
        Dim buttons As List(Of String) = web.FieldNames("ProjectsRowDeleteButton")
        web.Submit(buttons.FindLast(Function(b) web.Html.IndexOf(b) < web.Html.IndexOf("Still Has Sections")) & ".x", "1")
        ' The database's foreign key message is shown in an alert, and the row stays.
        Assert.Matches("alert\(""[^""]*FOREIGN KEY constraint failed""\)", web.Html)
        Assert.Contains("Still Has Sections", web.Html)
        Assert.Equal("1", _site.Scalar("SELECT COUNT(*) FROM Projects WHERE ProjectID = " & id))
    End Sub

    <Fact>
    Public Sub OnlyAdministratorsAddOrDeleteProjects()
        Dim web As WebSession = _site.NewSession()
        web.SignIn("manager", "manager")
        ' A manager also lands on the project list after signing in.
        Assert.Contains("Demo Corporate Site", web.Html)
        ' A manager's list has neither a new button nor any delete buttons.
        Assert.Empty(web.FieldNames("ProjectsNewButton"))
        Assert.Empty(web.FieldNames("ProjectsRowDeleteButton"))
        web.Get("Projects/AddProjectsPage.aspx")
        ' Opening the add page directly gives 403 for a manager.
        Assert.Equal(403, web.Status)
    End Sub

End Class
