''' <summary>
''' The rules the pages rest on: filling redirect URLs from a record control's record, and the
''' control-level role check of the base page.
''' </summary>
Public Class WebLayerTests

    Public Sub New()
        ' Points DataDirectory at a fresh demo database before any business class reads it.
        ' EnsureFresh does this only once per run, so the tests share that copy.
        TestDatabase.EnsureFresh()
    End Sub

    ' Fills url as the section record control of the edit page does with section 1 ("Home Page",
    ' owned by user 2).
    Private Shared Function Fill(ByVal url As String) As String
        Dim ctl As New CMSPro.UI.Controls.EditContentSectionsPage.ContentSectionsRecordControl()
        ' The ID matters: tokens with a control prefix are filled only when the prefix is this ID,
        ' as the second test shows.
        ctl.ID = "ContentSectionsRecordControl"
        ' Section record 1 is read from the test database as the record whose values fill the
        ' tokens.
        Return ctl.ModifyRedirectUrl(url, "", ContentSectionsTable.GetRecord("1", False), False)
    End Function

    <Fact>
    Public Sub RedirectUrlGetsKeyFieldAndForeignKeyValues()
        Dim key As String = ContentSectionsTable.GetRecord("1", False).GetID().ToXmlString()
        ' {PK} becomes the record id in XML form, FV tokens field values, and FK tokens the
        ' foreign key value. All are URL-encoded, so a space becomes "+", unless the prefix is
        ' NoUrlEncode, as the next assert shows.
        Assert.Equal("Show.aspx?ContentSections=" & HttpUtility.UrlEncode(key) & "&Name=Home+Page&Owner=2",
                     Fill("Show.aspx?ContentSections={PK}&Name={ContentSectionsRecordControl:FV:SectionName}&Owner={ContentSectionsRecordControl:FK:FK_ContentSections_users}"))
        Assert.Equal("Show.aspx?Name=Home Page", Fill("Show.aspx?Name={NoUrlEncode:FV:SectionName}"))
    End Sub

    <Fact>
    Public Sub RedirectUrlLeavesOtherControlsTokensAndStopsAtAMissingValue()
        ' A token that names another control is left as it stands, while the unprefixed token is
        ' filled.
        Assert.Equal("Show.aspx?Projects={ProjectsRecordControl:FV:ProjectID}&Name=Home+Page",
                     Fill("Show.aspx?Projects={ProjectsRecordControl:FV:ProjectID}&Name={FV:SectionName}"))
        ' An unknown column stops the filling, so the later, valid B token is left unfilled as
        ' well.
        Assert.Equal("Show.aspx?A={FV:NoSuchColumn}&B={FV:SectionName}",
                     Fill("Show.aspx?A={FV:NoSuchColumn}&B={FV:SectionName}"))
    End Sub

    <Fact>
    Public Sub AuthorizeHidesAControlFromAUserWithoutTheRole()
        Dim page As New BaseApplicationPage()
        ' A bare context and an in-process session are built by hand, so the session values set
        ' below are visible through HttpContext.Current.
        HttpContext.Current = New HttpContext(New HttpRequest("", "http://localhost/", ""), New HttpResponse(New StringWriter()))
        Dim session As New SessionState.HttpSessionStateContainer("test", New SessionState.SessionStateItemCollection(),
            New HttpStaticObjectsCollection(), 20, True, HttpCookieMode.UseCookies, SessionState.SessionStateMode.InProc, False)
        SessionState.SessionStateUtility.AddHttpSessionStateToContext(HttpContext.Current, session)
        Try
            HttpContext.Current.Session("UserID") = "3"
            ' The user holds only role 3.
            HttpContext.Current.Session("RoleIDs") = New String() {"3"}
            Dim forAdmins As New System.Web.UI.WebControls.Button()
            Dim forEditors As New System.Web.UI.WebControls.Button()
            page.Authorize(forAdmins, "1")
            ' Roles are given as a semicolon-separated list. The control stays visible only when
            ' one of the session's roles is in it, so "1" hides forAdmins and "1;2;3" keeps
            ' forEditors.
            page.Authorize(forEditors, "1;2;3")
            Assert.False(forAdmins.Visible)
            Assert.True(forEditors.Visible)
        Finally
            ' Cleared so later tests do not see the fake context.
            HttpContext.Current = Nothing
        End Try
    End Sub

End Class
