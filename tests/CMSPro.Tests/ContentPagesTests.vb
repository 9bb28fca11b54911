''' <summary>
''' Content editing (Content/AddEditContent.aspx), stored field values (Shared/ExportFieldValue.aspx)
''' and the full text of long values (the GetRecordFieldValue page method), through the running site.
''' </summary>
<Collection("Site")>
Public Class ContentPagesTests

    ''' <summary>
    ''' The type name as it travels URL-encoded in ExportFieldValue's Table parameter: %2c is the
    ''' comma and + a space, so the server reads the name followed by ", App_Code".
    ''' </summary>
    Private Const ContentTable As String = "CMSPro.Business.ContentTable%2c+App_Code"
    ''' <summary>
    ''' Every class in the "Site" collection is handed the same fixture, so these tests share one
    ''' running site and one database.
    ''' </summary>
    Private ReadOnly _site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        _site = site
    End Sub

    <Fact>
    Public Sub TextOfANewStoryOfAListIsStoredAndShownAgainOnEdit()
        Dim s As WebSession = _site.NewSession()
        s.SignIn("editor", "editor")
        s.Get("Content/AddEditContent.aspx?cud=2")
        ' The Guid makes the headline unique, so the SELECT by Body below finds only this run's
        ' row even after earlier runs against the same database.
        Dim headline As String = "Headline " & Guid.NewGuid().ToString("N")
        s.Submit("Unit4", headline & " <b>&</b>", "Unit5", "Line one" & vbCrLf & "line two",
                 "__EVENTTARGET", "SaveButton$Button", "__EVENTARGUMENT", "")
        ' Body is stored HTML-encoded, as the generated readers decode it; the story goes after the last.
        Dim story As String = _site.Scalar("SELECT StoryOrder FROM Content WHERE ContentUnitID = 4 AND Body = '" & headline & " &lt;b&gt;&amp;&lt;/b&gt;'")
        ' The new story's order must equal the highest order over all four units of the
        ' definition, so it sorts after every existing story.
        Assert.Equal(_site.Scalar("SELECT MAX(StoryOrder) FROM Content WHERE ContentUnitID IN (4, 5, 6, 7)"), story)
        Assert.Equal("Line one" & vbCrLf & "line two", _site.Scalar("SELECT Body FROM Content WHERE ContentUnitID = 5 AND StoryOrder = " & story))
        ' One row is stored for each of the four units, including the two left out of the post,
        ' and all of them share the story's order.
        Assert.Equal("4", _site.Scalar("SELECT COUNT(*) FROM Content WHERE ContentUnitID IN (4, 5, 6, 7) AND StoryOrder = " & story))
        ' The list links the story to its edit form, which shows the text again.
        s.Get("Content/AddEditContent.aspx?cud=2")
        ' The link text is the stored, already encoded body, written out without a second
        ' encoding, while the & between the query parameters becomes &amp;.
        Assert.Contains("<a href=""AddEditContent.aspx?cud=2&amp;sid=" & story & """>" & headline & " &lt;b&gt;&amp;&lt;/b&gt;</a>", s.Html)
        s.Get("Content/AddEditContent.aspx?cud=2&sid=" & story)
        ' The edit form shows the decoded text again, as it was typed.
        Assert.Equal(headline & " <b>&</b>", s.FormValues()("Unit4"))
        Assert.Equal("Line one" & vbCrLf & "line two", s.FormValues()("Unit5"))
    End Sub

    <Fact>
    Public Sub UploadedImageIsServedBackByteForByteAndAMissingRecordGives404()
        Dim s As WebSession = _site.NewSession()
        s.SignIn("owner", "owner")
        s.Get("Content/AddEditContent.aspx?cud=4")
        ' Eight fixed bytes followed by a Guid's 16 bytes give 24 bytes that differ on every run,
        ' so the bytes served back can only come from this upload.
        Dim image As Byte() = New Byte() {&H89, &H50, &H4E, &H47, &HD, &HA, &H1A, &HA}.Concat(Guid.NewGuid().ToByteArray()).ToArray()
        s.SubmitFile("Unit12", "product.png", image, "Unit9", "Product with a photo",
                     "__EVENTTARGET", "SaveButton$Button", "__EVENTARGUMENT", "")
        ' The id attribute must come before src inside the tag for this pattern to match.
        Dim src As Match = Regex.Match(s.Html, "<img[^>]*id=""StoredImage12""[^>]*src=""([^""]*)""")
        Assert.True(src.Success, "The saved story shows no stored image.")
        ' The src is relative and has &amp; between its parameters, so it is HTML-decoded and
        ' resolved against the current page's URL before the bytes are fetched.
        Assert.Equal(image, s.GetBytes(New Uri(s.Url, WebUtility.HtmlDecode(src.Groups(1).Value)).ToString()))
        Assert.Equal(200, s.Status)
        Assert.Equal("image/png", s.ContentType)
        ' Each query spoils one thing (the record, the field or the table), and each of the three
        ' must give 404.
        For Each query As String In {"Table=" & ContentTable & "&Field=ContentImage&Record=999999",
                                     "Table=" & ContentTable & "&Field=NoSuchField&Record=3",
                                     "Table=CMSPro.Business.NoSuchTable%2c+App_Code&Field=ContentImage&Record=3"}
            s.GetBytes("Shared/ExportFieldValue.aspx?" & query)
            Assert.Equal(404, s.Status)
        Next
    End Sub

    <Fact>
    Public Sub GetRecordFieldValueReturnsALongProjectUrlInFull()
        Dim url As String = "http://www.example.com/" & New String("x"c, 150) & "/" & Guid.NewGuid().ToString("N")
        Dim id As String = _site.Scalar("INSERT INTO Projects (ProjectName, ProjectURL) VALUES ('Long URL', '" & url & "'); SELECT last_insert_rowid();")
        Dim s As WebSession = _site.NewSession()
        s.SignIn("admin", "admin")
        Dim json As String = s.PageMethod("Projects/ShowProjectsTablePage.aspx", "GetRecordFieldValue",
            "{""tableName"":""CMSPro.Business.ProjectsTable, App_Code"",""recordID"":""" & id & """,""columnName"":""ProjectURL""," &
            """title"":""Project URL"",""persist"":false,""popupWindowHeight"":200,""popupWindowWidth"":300,""popupWindowScrollBar"":true}")
        Assert.Equal(200, s.Status)
        Assert.Contains("[""Project URL"",""" & url & """,false,300,200,true,null]", json)
    End Sub

End Class
