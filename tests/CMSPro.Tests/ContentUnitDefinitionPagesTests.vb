''' <summary>
''' The content unit definition pages, GenerateCode and the licence registration page, driven
''' over HTTP as a signed-in user would.
''' </summary>
<Collection("Site")>
Public Class ContentUnitDefinitionPagesTests

    Private ReadOnly _site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        _site = site
    End Sub

    Private Function SignedIn() As WebSession
        Dim web As WebSession = _site.NewSession()
        web.SignIn("admin", "admin")
        Return web
    End Function

    ''' <summary>
    ''' Name/value pairs come first, then the event fields; the target is the id with "$Button"
    ''' appended, so the postback is raised by the button's inner control.
    ''' </summary>
    Private Shared Sub ClickThemeButton(ByVal web As WebSession, ByVal id As String, ParamArray pairs() As String)
        Dim all As New List(Of String)(pairs)
        all.AddRange({"__EVENTTARGET", id & "$Button", "__EVENTARGUMENT", ""})
        web.Submit(all.ToArray())
    End Sub

    ' The lines of a definition as label/type/order, in line order.
    Private Function Lines(ByVal id As String) As String
        ' group_concat over the ordered subquery joins the lines with commas, e.g.
        ' "Title/1/1,Teaser/2/2"; a definition with no lines gives NULL.
        Return _site.Scalar("SELECT group_concat(UnitLabel || '/' || ContentType || '/' || LineOrder) FROM (SELECT * FROM ContentUnit WHERE ContentUnitDefinitionID = " & id & " ORDER BY LineOrder)")
    End Function

    <Fact>
    Public Sub AddStoresAListDefinitionAndThenItsRowsInLineOrder()
        Dim web As WebSession = SignedIn()
        web.Get("ContentUnitDefinition/AddContentUnitDefinitionPage.aspx")
        web.ClickImage("ContentUnitAddButton")
        web.ClickImage("ContentUnitAddButton")
        ' After two add clicks the form has four line rows, and the three lists give the posted
        ' names of each row's label, type and order fields.
        Dim labels As List(Of String) = web.FieldNames("UnitLabel"), types As List(Of String) = web.FieldNames("ContentType1")
        Dim orders As List(Of String) = web.FieldNames("LineOrder")
        Assert.Equal(4, labels.Count)
        ' The lines are typed, the fourth is deleted, and the type turns to list (which locks the
        ' first line) in one post.
        web.Submit(labels(0), "Title", types(0), "1", orders(0), "1", labels(1), "Teaser", types(1), "2", orders(1), "2",
                   labels(2), "Picture", types(2), "5", orders(2), "3", web.FieldName("ContentUnitType"), "2",
                   web.FieldNames("ContentUnitRowDeleteButton")(3) & ".x", "1")
        ' Three rows remain after the delete.
        Assert.Equal(3, Regex.Matches(web.Html, "name=""[^""]*UnitLabel""").Count)
        ' The story page field appears only once the type is list.
        Assert.Contains("StoryPageLocation", web.Html)
        ClickThemeButton(web, "SaveButton", web.FieldName("ContentSection"), "2", web.FieldName("ContentUnitDescription"), "CUD add list",
                         web.FieldName("IndexPageLocation"), "news/index.aspx", web.FieldName("StoryPageLocation"), "news/story.aspx")
        Dim id As String = _site.Scalar("SELECT ContentUnitDefinitionID FROM ContentUnitDefinition WHERE ContentUnitDescription = 'CUD add list' AND ContentUnitType = 2")
        Assert.NotNull(id)
        ' A successful save sends the browser to the edit page of the new id.
        Assert.EndsWith("/ContentUnitDefinition/EditContentUnitDefinitionPage.aspx?ContentUnitDefinition=" & id, web.Url.ToString())
        ' The three lines are stored in line order with their posted types; the deleted fourth is
        ' absent.
        Assert.Equal("Title/1/1,Teaser/2/2,Picture/5/3", Lines(id))
    End Sub

    <Fact>
    Public Sub AddRefusesAListWithoutAStoryPage()
        Dim web As WebSession = SignedIn()
        web.Get("ContentUnitDefinition/AddContentUnitDefinitionPage.aspx")
        ' The story page field is absent on a fresh add form.
        Assert.DoesNotContain("StoryPageLocation", web.Html)
        ' The type is posted as its own postback, with the drop-down as the event target, so the
        ' form rebuilds for type 2 before the save.
        web.Submit("__EVENTTARGET", web.FieldName("ContentUnitType"), "__EVENTARGUMENT", "", web.FieldName("ContentUnitType"), "2")
        ClickThemeButton(web, "SaveButton", web.FieldName("ContentSection"), "2", web.FieldName("ContentUnitDescription"), "CUD no story")
        Assert.Contains("A location and filename for the story file must be specified.", web.Html)
        ' After the refusal nothing was stored under that description.
        Assert.Equal("0", _site.Scalar("SELECT count(*) FROM ContentUnitDefinition WHERE ContentUnitDescription = 'CUD no story'"))
    End Sub

    Private Function NewListDefinition(ByVal description As String) As String
        ' Seeds a list definition for section 2 whose three lines (Title, Teaser, Picture with
        ' types 1, 2 and 5, orders 1 to 3) are inserted directly.
        Dim id As String = _site.Scalar("INSERT INTO ContentUnitDefinition (ContentSection, ContentUnitDescription, ContentUnitType, OrderBy, IndexPageLocation, StoryPageLocation) " &
                                        "VALUES (2, '" & description & "', 2, 1, 'a.aspx', 'b.aspx'); SELECT last_insert_rowid()")
        _site.Scalar("INSERT INTO ContentUnit (UnitLabel, ContentUnitDefinitionID, ContentType, LineOrder) VALUES " &
                     "('Title', " & id & ", 1, 1), ('Teaser', " & id & ", 2, 2), ('Picture', " & id & ", 5, 3)")
        Return id
    End Function

    <Fact>
    Public Sub EditChangesTheDescriptionAndDeletesARowOnSave()
        Dim id As String = NewListDefinition("CUD edit")
        Dim web As WebSession = SignedIn()
        web.Get("ContentUnitDefinition/EditContentUnitDefinitionPage.aspx?ContentUnitDefinition=" & id)
        ' This text on the edit page shows that the seeded type 2 is read back as a list.
        Assert.Contains("A list containing multiple units of content", web.Html)
        ' Deleting the second row (Teaser) changes only the form.
        web.Submit(web.FieldNames("ContentUnitRowDeleteButton")(1) & ".x", "1")
        ' Until the save the database still holds all three lines.
        Assert.Equal("Title/1/1,Teaser/2/2,Picture/5/3", Lines(id))
        ClickThemeButton(web, "SaveButton", web.FieldName("ContentUnitDescription"), "CUD edited")
        Assert.Equal("CUD edited", _site.Scalar("SELECT ContentUnitDescription FROM ContentUnitDefinition WHERE ContentUnitDefinitionID = " & id))
        ' The save stores both the new description and the deleted row.
        Assert.Equal("Title/1/1,Picture/5/3", Lines(id))
    End Sub

    <Fact>
    Public Sub AddOfAListChosenBeforeItsLinesSavesTheHeldFirstLine()
        Dim web As WebSession = SignedIn()
        web.Get("ContentUnitDefinition/AddContentUnitDefinitionPage.aspx")
        web.Submit("__EVENTTARGET", web.FieldName("ContentUnitType"), "__EVENTARGUMENT", "", web.FieldName("ContentUnitType"), "2")
        ' One add click gives a second line after the first line that the list type holds.
        web.ClickImage("ContentUnitAddButton")
        Dim labels As List(Of String) = web.FieldNames("UnitLabel")
        ' These fields are reused for both posts below; the first line's type is never posted.
        Dim fields As String() = {web.FieldName("ContentSection"), "2", web.FieldName("IndexPageLocation"), "i.aspx", web.FieldName("StoryPageLocation"), "s.aspx",
                                  labels(0), "Title", labels(1), "Teaser", web.FieldNames("ContentType1")(1), "2"}
        ' The first save, with an empty description, is refused.
        ClickThemeButton(web, "SaveButton", fields.Concat({web.FieldName("ContentUnitDescription"), ""}).ToArray())
        Assert.Contains("Description is required.", web.Html)
        ClickThemeButton(web, "SaveButton", fields.Concat({web.FieldName("ContentUnitDescription"), "CUD held add"}).ToArray())
        Dim id As String = _site.Scalar("SELECT ContentUnitDefinitionID FROM ContentUnitDefinition WHERE ContentUnitDescription = 'CUD held add'")
        Assert.NotNull(id)
        ' The held first line is saved as Title with type 1 and order 1 even though its type was
        ' never posted; the added line gets order 2.
        Assert.Equal("Title/1/1,Teaser/2/2", Lines(id))
    End Sub

    <Fact>
    Public Sub EditOfAListHoldsTheStoredFirstLineAndNumbersTheAddedOne()
        Dim id As String = NewListDefinition("CUD held edit")
        Dim web As WebSession = SignedIn()
        web.Get("ContentUnitDefinition/EditContentUnitDefinitionPage.aspx?ContentUnitDefinition=" & id)
        web.ClickImage("ContentUnitAddButton")
        ' The refused save must keep the added line across the postback.
        ClickThemeButton(web, "SaveButton", web.FieldName("ContentUnitDescription"), "")
        Assert.Contains("Description is required.", web.Html)
        ' Index 0 of the editable fields is the added line, since the stored lines are held.
        ClickThemeButton(web, "SaveButton", web.FieldName("ContentUnitDescription"), "CUD held edit",
                         web.FieldNames("UnitLabel")(0), "Link", web.FieldNames("ContentType1")(0), "4")
        ' The added line is numbered 4, after the three stored lines.
        Assert.Equal("Title/1/1,Teaser/2/2,Picture/5/3,Link/4/4", Lines(id))
    End Sub

    <Fact>
    Public Sub GenerateCodeOfADefinitionEndsOnTheRegisterPage()
        Dim id As String = NewListDefinition("CUD generate")
        Dim web As WebSession = SignedIn()
        web.Get("ContentUnitDefinition/EditContentUnitDefinitionPage.aspx?ContentUnitDefinition=" & id)
        ' Follows the link of the control named Button$Button on the edit page.
        web.ClickLink("Button$Button")
        Assert.EndsWith("/ContentUnitDefinition/GenerateCode.aspx?cud=" & id, web.Url.ToString())
        Assert.Contains("Register CMSPro", web.Html)
        ' The result is unused; the call is there to find the Serial field on the register page.
        web.FieldName("Serial")
    End Sub

    <Fact>
    Public Sub RegisterStoresTheSerialWhereGenerateCodeReadsIt()
        ' A unique serial, so the value read from the registry can only come from this run.
        Dim serial As String = "CMSPRO-" & Guid.NewGuid().ToString("N")
        Dim web As WebSession = _site.NewSession()
        ' The register page is opened without signing in.
        web.Get("security/register.aspx")
        ClickThemeButton(web, "RegisterButton", web.FieldName("Serial"), serial)
        Assert.Contains("The serial number has been stored.", web.Html)
        ' GenerateCode.ReadSerialNumber: GetRegValue(HKLM, this key, "Serial").
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Logical Developers\Logical CMS\1.1")
            Assert.Equal(serial, CStr(key.GetValue("Serial")))
        End Using
    End Sub

End Class
