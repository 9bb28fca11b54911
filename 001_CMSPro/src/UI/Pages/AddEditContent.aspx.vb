Imports BaseClasses.Utils
Imports CMSPro.Business

Namespace UI.Pages

''' <summary>
''' Content/AddEditContent.aspx?cud=ContentUnitDefinitionID[&amp;sid=StoryOrder]: one story of a
''' content unit definition, one field per content unit in line order (a text box for the text
''' content types 1-4, a file upload for the image type 5). Save stores one Content row per unit:
''' Body HTML-encoded (the code GenerateCode writes reads it back through Server.HtmlDecode),
''' ContentImage as bytes, StoryOrder and DateStamp. A list-type definition also lists its stories
''' (vwMultiPageLookup, newest first as the generated index page orders them); without sid its
''' form adds a new story after the last. A single-type definition has one story.
''' </summary>
Partial Public Class AddEditContent
    Inherits BaseApplicationPage

    ''' <summary>
    ''' ContentUnitType value that makes a definition a list of stories; IsList compares against it,
    ''' and any other value is treated as a single-type definition.
    ''' </summary>
    Private Const LIST_UNIT_TYPE As Integer = 2
    ''' <summary>
    ''' ContentType0 value for which AddField builds a FileUpload instead of a TextBox, and
    ''' SaveStory stores bytes instead of Body.
    ''' </summary>
    Private Const IMAGE_CONTENT_TYPE As Integer = 5
    ''' <summary>
    ''' Type name sent, URL-encoded, as the Table parameter of ExportFieldValue.aspx so that it can
    ''' return a stored ContentImage.
    ''' </summary>
    Private Const CONTENT_TABLE As String = "CMSPro.Business.ContentTable, App_Code"

    Protected WithEvents ContentTitle As System.Web.UI.WebControls.Literal
    Protected WithEvents StoryTitle As System.Web.UI.WebControls.Literal
    Protected WithEvents StoryList As System.Web.UI.WebControls.PlaceHolder
    Protected WithEvents ContentFields As System.Web.UI.WebControls.PlaceHolder
    Protected WithEvents SaveButton As CMSPro.UI.ThemeButton
    Protected WithEvents CancelButton As CMSPro.UI.ThemeButton
    Protected WithEvents ValidationSummary1 As System.Web.UI.WebControls.ValidationSummary

    ''' <summary>
    ''' Stays Nothing when cud matches no row; both click handlers check it before using it.
    ''' </summary>
    Private _definition As ContentUnitDefinitionRecord
    ''' <summary>
    ''' Starts empty so that SaveStory and LastStory loop over nothing if LoadData returned before
    ''' the units were read.
    ''' </summary>
    Private _units As ContentUnitRecord() = New ContentUnitRecord() {}
    ' The StoryOrder edited; 0 for the new story of a list and for a single-type definition.
    Private _story As Integer

    Private ReadOnly Property IsList() As Boolean
        Get
            ' False while no definition is loaded, so FindContent and SaveStory then take the
            ' single-type path.
            Return Me._definition IsNot Nothing AndAlso Me._definition.ContentUnitType = LIST_UNIT_TYPE
        End Get
    End Property

    ' The fields are made in Init, so that they get their posted values and view state.
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Me.Authorize(Me.GetAuthorizedRoles())
        AddHandler Me.SaveButton.Button.Click, AddressOf SaveButton_Click
        AddHandler Me.CancelButton.Button.Click, AddressOf CancelButton_Click
        ' Errors are shown as a script alert, and the page still renders with whatever fields were
        ' added before the failure.
        Try
            DbUtils.StartTransaction()
            Me.LoadData()
        Catch ex As Exception
            MiscUtils.RegisterJScriptAlert(Me, "Page_Load_Error_Message", ex.Message)
        Finally
            ' In Finally so that the transaction is ended even when LoadData throws.
            DbUtils.EndTransaction()
        End Try
    End Sub

    Protected Overridable Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Me.IsPostBack Then
            ' Set only on the first request; later postbacks carry it in the summary's view state.
            Me.ValidationSummary1.HeaderText = GetResourceValue("ValidationSummaryHeaderText", "CMSPro")
        End If
    End Sub

    Public Sub LoadData()
        Dim definitionId As Integer
        ' A missing or non-numeric cud leaves 0, so the lookup below then searches for ID 0.
        Integer.TryParse(Me.Request.QueryString("cud"), definitionId)
        Dim where As New WhereClause()
        where.iAND(ContentUnitDefinitionTable.ContentUnitDefinitionID, BaseFilter.ComparisonOperator.EqualsTo, definitionId.ToString())
        ' Page size 1, so at most one definition comes back.
        Dim found As ContentUnitDefinitionRecord() = ContentUnitDefinitionTable.GetRecords(where, Nothing, BaseTable.MIN_PAGE_NUMBER, 1)
        ' Without a definition there is nothing to save, so the button is hidden.
        Me.SaveButton.Visible = found.Length > 0
        If found.Length = 0 Then
            ' The raw query value is HTML-encoded because a Literal writes its text unchanged.
            Me.ContentTitle.Text = "There is no content unit definition " & Server.HtmlEncode(Me.Request.QueryString("cud")) & "."
            Return
        End If
        Me._definition = found(0)
        Me.ContentTitle.Text = Server.HtmlEncode(Me._definition.ContentUnitDescription)

        Dim unitWhere As New WhereClause()
        unitWhere.iAND(ContentUnitTable.ContentUnitDefinitionID, BaseFilter.ComparisonOperator.EqualsTo, definitionId.ToString())
        ' Ascending LineOrder sets the order of the fields on the form, and SaveStory visits the
        ' units in the same order.
        Dim lineOrder As New OrderBy(False, False)
        lineOrder.Add(ContentUnitTable.LineOrder, OrderByItem.OrderDir.Asc)
        Me._units = ContentUnitTable.GetRecords(unitWhere, lineOrder, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)

        If Me.IsList Then
            ' A missing or invalid sid leaves 0, which means a new story; sid=3 edits story 3 and
            ' shows the title "Story 3".
            Integer.TryParse(Me.Request.QueryString("sid"), Me._story)
            Me.StoryTitle.Text = "<h2>" & If(Me._story > 0, "Story " & Me._story, "New story") & "</h2>"
            Me.ShowStories(definitionId)
        End If
        For Each unit As ContentUnitRecord In Me._units
            ' Every unit gets a field, filled from its row for this story when one exists.
            Me.AddField(unit, Me.FindContent(unit.ContentUnitID))
        Next
    End Sub

    ' The stories of the list, each with its edit link, and a link for a new story.
    Private Sub ShowStories(ByVal definitionId As Integer)
        Dim where As New WhereClause()
        where.iAND(VwMultiPageLookupView.ContentUnitDefinitionID, BaseFilter.ComparisonOperator.EqualsTo, definitionId.ToString())
        Dim newestFirst As New OrderBy(False, False)
        newestFirst.Add(VwMultiPageLookupView.StoryOrder, OrderByItem.OrderDir.Desc)
        Me.StoryList.Controls.Add(New LiteralControl("<ul class=""storyList"">"))
        For Each story As VwMultiPageLookupRecord In VwMultiPageLookupView.GetRecords(where, newestFirst, BaseTable.MIN_PAGE_NUMBER, BaseTable.MAX_BATCH_SIZE)
            ' Body is stored encoded, so it is decoded here and re-encoded by AddStoryLink; a Body
            ' of "Tom &amp; Jerry" becomes the link text "Tom & Jerry", and an empty Body falls
            ' back to "Story n".
            Dim text As String = Server.HtmlDecode(story.Body)
            Me.AddStoryLink("AddEditContent.aspx?cud=" & definitionId & "&sid=" & story.StoryOrder, If(text = "", "Story " & story.StoryOrder, text))
        Next
        ' Without sid the target page treats the story as new, so saving there adds a story after
        ' the last one.
        Me.AddStoryLink("AddEditContent.aspx?cud=" & definitionId, "Add a new story")
        Me.StoryList.Controls.Add(New LiteralControl("</ul>"))
    End Sub

    Private Sub AddStoryLink(ByVal url As String, ByVal text As String)
        Dim link As New HyperLink()
        link.NavigateUrl = url
        ' HyperLink.Text is rendered as HTML, so the text is encoded here.
        link.Text = Server.HtmlEncode(text)
        Me.StoryList.Controls.Add(New LiteralControl("<li>"))
        Me.StoryList.Controls.Add(link)
        Me.StoryList.Controls.Add(New LiteralControl("</li>"))
    End Sub

    ' The label and field of a unit ("Unit" & ContentUnitID), filled from its Content row.
    Private Sub AddField(ByVal unit As ContentUnitRecord, ByVal content As ContentRecord)
        ' Looks up the content type by ContentType0 to show its name next to the unit label.
        Dim typeName As String = ContentTypeTable.GetRecord(unit.ContentType0.ToString(), False).ContentType0
        Me.ContentFields.Controls.Add(New LiteralControl("<p><label for=""Unit" & unit.ContentUnitID & """>" & _
            Server.HtmlEncode(unit.UnitLabel & " (" & typeName & ")") & "</label><br/>"))
        If unit.ContentType0 = IMAGE_CONTENT_TYPE Then
            ' A preview appears only when the row already holds an image, so a new story shows the
            ' upload box alone.
            If content IsNot Nothing AndAlso content.ContentImageSpecified Then
                Dim image As New System.Web.UI.WebControls.Image()
                image.ID = "StoredImage" & unit.ContentUnitID
                image.AlternateText = unit.UnitLabel
                image.ImageUrl = "../Shared/ExportFieldValue.aspx?Table=" & Server.UrlEncode(CONTENT_TABLE) & _
                    "&Field=ContentImage&Record=" & Server.UrlEncode(content.GetID().ToString())
                Me.ContentFields.Controls.Add(image)
                Me.ContentFields.Controls.Add(New LiteralControl("<br/>"))
            End If
            Dim upload As New FileUpload()
            ' Uses the same "Unit" & ContentUnitID naming as the text box, so SaveStory finds
            ' either kind of field with one FindControl call.
            upload.ID = "Unit" & unit.ContentUnitID
            Me.ContentFields.Controls.Add(upload)
        Else
            Dim box As New TextBox()
            box.ID = "Unit" & unit.ContentUnitID
            box.Columns = 80
            ' Types 2 and 3 get a six-row multi-line box; types 1 and 4 stay single-line.
            If unit.ContentType0 = 2 OrElse unit.ContentType0 = 3 Then
                box.TextMode = TextBoxMode.MultiLine
                box.Rows = 6
            End If
            ' Decoding shows the text as typed; when there is no row yet the box starts empty.
            If content IsNot Nothing Then box.Text = Server.HtmlDecode(content.Body)
            Me.ContentFields.Controls.Add(box)
        End If
        Me.ContentFields.Controls.Add(New LiteralControl("</p>"))
    End Sub

    ' The Content row of the unit for the story edited (a single-type definition: the unit's first
    ' row); Nothing when there is none yet.
    Private Function FindContent(ByVal unitId As Integer) As ContentRecord
        ' A new story of a list has no rows yet, so no query is run.
        If Me.IsList AndAlso Me._story <= 0 Then Return Nothing
        Dim where As New WhereClause()
        where.iAND(ContentTable.ContentUnitID, BaseFilter.ComparisonOperator.EqualsTo, unitId.ToString())
        ' A single-type definition has no story filter, so the ascending order returns the row
        ' with the lowest StoryOrder.
        If Me.IsList Then where.iAND(ContentTable.StoryOrder, BaseFilter.ComparisonOperator.EqualsTo, Me._story.ToString())
        Dim order As New OrderBy(False, False)
        order.Add(ContentTable.StoryOrder, OrderByItem.OrderDir.Asc)
        Dim rows As ContentRecord() = ContentTable.GetRecords(where, order, BaseTable.MIN_PAGE_NUMBER, 1)
        If rows.Length = 0 Then Return Nothing
        Return rows(0)
    End Function

    ' The highest StoryOrder of the definition's content.
    Private Function LastStory() As Integer
        ' Stays 0 when the definition has no content, so the first new story gets StoryOrder 1.
        Dim last As Integer = 0
        Dim order As New OrderBy(False, False)
        order.Add(ContentTable.StoryOrder, OrderByItem.OrderDir.Desc)
        ' Takes the maximum over each unit's highest StoryOrder; if unit A reaches 3 and unit B
        ' reaches 4, the result is 4 and the new story becomes 5.
        For Each unit As ContentUnitRecord In Me._units
            Dim where As New WhereClause()
            where.iAND(ContentTable.ContentUnitID, BaseFilter.ComparisonOperator.EqualsTo, unit.ContentUnitID.ToString())
            Dim rows As ContentRecord() = ContentTable.GetRecords(where, order, BaseTable.MIN_PAGE_NUMBER, 1)
            If rows.Length > 0 Then last = Math.Max(last, rows(0).StoryOrder)
        Next
        Return last
    End Function

    ' One Content row per unit: a new story of a list goes after the last one.
    Private Sub SaveStory()
        ' The number is set in the same transaction as the saves, and _story keeps it so that the
        ' redirect can add it as sid.
        If Me.IsList AndAlso Me._story <= 0 Then Me._story = Me.LastStory() + 1
        For Each unit As ContentUnitRecord In Me._units
            Dim content As ContentRecord = Me.FindContent(unit.ContentUnitID)
            If content Is Nothing Then
                content = CType(ContentTable.CreateNewRecord(), ContentRecord)
                content.ContentUnitID = unit.ContentUnitID
                ' Math.Max gives a single-type definition, whose _story is 0, StoryOrder 1.
                content.StoryOrder = Math.Max(Me._story, 1)
            End If
            ' The control exists because LoadData built the fields during Init of this same
            ' postback.
            Dim field As Control = Me.ContentFields.FindControl("Unit" & unit.ContentUnitID)
            If TypeOf field Is FileUpload Then
                ' When no file is posted, the stored image is kept.
                If CType(field, FileUpload).HasFile Then content.ContentImage = CType(field, FileUpload).FileBytes
            Else
                ' Stored encoded; AddField and ShowStories decode it again when reading it back.
                content.Body = Server.HtmlEncode(CType(field, TextBox).Text)
            End If
            ' Every unit's row is saved with a new DateStamp, even when its value did not change.
            content.DateStamp = DateTime.Now
            content.Save()
        Next
    End Sub

    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' With no definition loaded there are no units, so nothing is saved.
        If Me._definition Is Nothing Then Return
        Try
            DbUtils.StartTransaction()
            ' On a page refresh the save is skipped, but the commit and the redirect still happen.
            If Not Me.IsPageRefresh Then Me.SaveStory()
            Me.CommitTransaction(sender)
        Catch ex As Exception
            Me.RollBackTransaction(sender)
            Me.ErrorOnPage = True
            MiscUtils.RegisterJScriptAlert(Me, "BUTTON_CLICK_MESSAGE", ex.Message)
            Return
        Finally
            DbUtils.EndTransaction()
        End Try
        ' After a new list story is saved, _story holds its assigned number, so the redirect
        ' reopens that story; a single-type definition gets no sid.
        Dim url As String = "AddEditContent.aspx?cud=" & Me._definition.ContentUnitDefinitionID
        If Me.IsList AndAlso Me._story > 0 Then url &= "&sid=" & Me._story
        Me.Response.Redirect(url)
    End Sub

    ' Back to the section the definition belongs to.
    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' No definition means no section is known, so Cancel goes to the site start page.
        If Me._definition Is Nothing Then
            Me.Response.Redirect("../Default.aspx")
        Else
            ' ContentSection of the definition is passed as the ContentSections key of the section
            ' view.
            Me.Response.Redirect("../ContentSections/ShowContentSectionsPage.aspx?ContentSections=" & Me._definition.ContentSection)
        End If
    End Sub

End Class

End Namespace
