''' <summary>
''' The content section pages over HTTP: the list of the current project (search, completions,
''' row view, edit and delete), the add and edit forms and the view with its definitions.
''' </summary>
<Collection("Site")>
Public Class ContentSectionsPagesTests

    ''' <summary>
    ''' The same path is used to open the list, to call its page methods and to check where a save
    ''' lands.
    ''' </summary>
    Private Const List As String = "ContentSections/ShowContentSectionsTablePage.aspx"
    Private ReadOnly _site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        _site = site
    End Sub

    ''' <summary>
    ''' The test users' passwords equal their user names.
    ''' </summary>
    Private Function SignedIn(ByVal user As String) As WebSession
        Dim s As WebSession = _site.NewSession()
        s.SignIn(user, user)
        Return s
    End Function

    ' Opens the list of a signed-in session and searches it for text.
    Private Shared Function Search(ByVal s As WebSession, ByVal text As String) As String
        s.Get(List)
        ' The search box's posted name is looked up from the page, and Submit returns the HTML of
        ' the answer.
        Return s.Submit(s.FieldName("ContentSectionsSearchArea"), text, "__EVENTTARGET", "ContentSectionsSearchButton$Button", "__EVENTARGUMENT", "")
    End Function

    Private Function NewSection(ByVal name As String) As String
        ' The section goes into project 1 with ContentOwner 2, and last_insert_rowid() returns its
        ' new ContentSectionID as text.
        Return _site.Scalar("INSERT INTO ContentSections (ProjectID, SectionName, ContentOwner) VALUES (1, '" & name & "', 2); SELECT last_insert_rowid();")
    End Function

    <Fact>
    Public Sub ListShowsTheSectionsOfTheUsersProjectAndAnOwnerOnlyHisOwn()
        ' The admin's list holds only sections of the user's project, so Products, which is shown
        ' to belong elsewhere, must be absent.
        Dim html As String = SignedIn("admin").Get(List)
        Assert.Contains("<td>Home Page</td>", html)
        Assert.Contains("<td>About Us</td>", html)
        Assert.DoesNotContain("<td>Products</td>", html)
        ' The owner's list is narrower still: About Us stays and News goes.
        html = SignedIn("owner").Get(List)
        Assert.Contains("<td>About Us</td>", html)
        Assert.DoesNotContain("<td>News</td>", html)
    End Sub

    <Fact>
    Public Sub SearchNarrowsTheListAndKeepsItsText()
        Dim s As WebSession = SignedIn("editor")
        ' "New" matches News and not Home Page.
        Dim html As String = Search(s, "New")
        Assert.Contains("<td>News</td>", html)
        Assert.DoesNotContain("<td>Home Page</td>", html)
        ' After the postback the search box still holds the text that was searched for.
        Assert.Equal("New", s.FormValues()(s.FieldName("ContentSectionsSearchArea")))
    End Sub

    <Fact>
    Public Sub CompletionsOfferNamesWithAWordStartingWithTheText()
        ' Adds a name whose second word starts with "Pa", to check that matching ignores case and
        ' is not limited to the first word.
        NewSection("Sub-Pages Index")
        Dim json As String = "{""prefixText"":""pa"",""count"":10}"
        Dim answer As String = SignedIn("editor").PageMethod(List, "GetAutoCompletionList_ContentSectionsSearchArea", json)
        ' A match on a later word can come back shortened to "... Page", while another name is
        ' returned whole.
        Assert.Contains("""... Page""", answer)
        Assert.Contains("""Sub-Pages Index""", answer)
        Assert.DoesNotContain("News", answer)
        ' An anonymous session gets the empty list inside the "d" wrapper of the page method's
        ' JSON answer.
        Assert.Equal("{""d"":[]}", _site.NewSession().PageMethod(List, "GetAutoCompletionList_ContentSectionsSearchArea", json))
    End Sub

    <Fact>
    Public Sub SectionAddedThroughTheFormAppearsInTheList()
        Dim s As WebSession = SignedIn("manager")
        s.Get(List)
        s.ClickImage("ContentSectionsNewButton")
        ' Only the name and owner 3 are posted; the project is not posted at all.
        s.Submit(s.FieldName("SectionName"), "Form Section Added", s.FieldName("ContentOwner"), "3", "__EVENTTARGET", "SaveButton$Button", "__EVENTARGUMENT", "")
        Assert.EndsWith(List, s.Url.AbsolutePath)
        ' ProjectID 1 comes from the user's project, not from the form, and owner 3 is stored as
        ' it was posted.
        Assert.Equal("1|3", _site.Scalar("SELECT ProjectID || '|' || ContentOwner FROM ContentSections WHERE SectionName = 'Form Section Added'"))
        Assert.Contains("<td>Form Section Added</td>", Search(s, "Form Section Added"))
    End Sub

    <Fact>
    Public Sub SectionWithoutANameIsRefused()
        Dim s As WebSession = SignedIn("manager")
        ' The count taken before the post must be unchanged after the refused save.
        Dim before As String = _site.Scalar("SELECT COUNT(*) FROM ContentSections")
        s.Get("ContentSections/AddContentSectionsPage.aspx")
        s.Submit(s.FieldName("SectionName"), "", s.FieldName("ContentOwner"), "3", "__EVENTTARGET", "SaveButton$Button", "__EVENTARGUMENT", "")
        Assert.Contains("Section Name is required.", s.Html)
        Assert.Equal(before, _site.Scalar("SELECT COUNT(*) FROM ContentSections"))
    End Sub

    <Fact>
    Public Sub EditStoresNameAndOwner()
        Dim id As String = NewSection("Form Section Edit Me")
        Dim s As WebSession = SignedIn("manager")
        Search(s, "Form Section Edit Me")
        ' After the search the only row left is the new section, so its edit button opens that
        ' row.
        s.ClickImage("ContentSectionsRowEditButton")
        Assert.Equal("Form Section Edit Me", s.FormValues()(s.FieldName("SectionName")))
        s.Submit(s.FieldName("SectionName"), "Form Section Edited", s.FieldName("ContentOwner"), "4", "__EVENTTARGET", "SaveButton$Button", "__EVENTARGUMENT", "")
        Assert.Equal("Form Section Edited|4", _site.Scalar("SELECT SectionName || '|' || ContentOwner FROM ContentSections WHERE ContentSectionID = " & id))
    End Sub

    <Fact>
    Public Sub ViewListsTheSectionsContentUnitDefinitions()
        Dim s As WebSession = SignedIn("editor")
        Search(s, "News")
        ' The view must show only the content unit definitions of the News section.
        Dim html As String = s.ClickImage("ContentSectionsRowViewButton")
        Assert.Contains("ShowContentSectionsPage.aspx", s.Url.AbsolutePath)
        Assert.Contains("<td>Latest News</td>", html)
        Assert.DoesNotContain("Home Page Welcome", html)
    End Sub

    <Fact>
    Public Sub ALongNameWithAnAmpersandIsEncodedOnceOnTheListAndTheView()
        ' The 100 trailing x's make the name long; the assertions check only its start and that &
        ' is encoded exactly once.
        NewSection("Reports & statements" & New String("x"c, 100))
        Dim s As WebSession = SignedIn("admin")
        Dim html As String = Search(s, "Reports & statements")
        Assert.Contains(">Reports &amp; statementsxxx", html)
        Assert.DoesNotContain("&amp;amp;", html)
        html = s.ClickImage("ContentSectionsRowViewButton")
        Assert.Contains(">Reports &amp; statementsxxx", html)
        Assert.DoesNotContain("&amp;amp;", html)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheRow()
        Dim id As String = NewSection("Form Section Delete Me")
        Dim s As WebSession = SignedIn("admin")
        Search(s, "Form Section Delete Me")
        Dim html As String = s.ClickImage("ContentSectionsRowDeleteButton")
        Assert.DoesNotContain("<td>Form Section Delete Me</td>", html)
        ' The row must be gone from the database as well as from the page.
        Assert.Equal("0", _site.Scalar("SELECT COUNT(*) FROM ContentSections WHERE ContentSectionID = " & id))
    End Sub

End Class
