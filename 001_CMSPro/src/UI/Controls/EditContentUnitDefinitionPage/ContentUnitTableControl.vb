#Region "Imports statements"

Imports System
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports BaseClasses
Imports BaseClasses.Web.UI.WebControls
Imports BaseClasses.Data
Imports BaseClasses.Utils

Imports CMSPro.Business
Imports CMSPro.Data
Imports CMSPro.UI

#End Region

Namespace UI.Controls.EditContentUnitDefinitionPage
	
  Public Class ContentUnitTableControlRow
    Inherits BaseContentUnitTableControlRow
    
    ' The BaseContentUnitTableControlRow implements code for a ROW within the
    ' the ContentUnitTableControl table.  The BaseContentUnitTableControlRow implements the DataBind and SaveData methods.
	  ' The loading of data is actually performed by the LoadData method in the base class of ContentUnitTableControl.
	
		' This is the ideal place to add your code customizations. For example, you can override the LoadData, 
		' CreateWhereClause, DataBind, SaveData, GetUIData, and Validate methods.
		

  End Class
  
    Public Class ContentUnitTableControl
        Inherits BaseContentUnitTableControl

 ' The ContentUnitTableControl class implements the DataGrid web control.
    ' It is responsible for displaying the column header, 
    ' handling events on the column header, wrapping the DataGridTable with a 
    ' Panel if Scrolling is enabled, displaying the pagination controls.
    ' This becomes the ideal place to add your code customizations. For example, you can override the DataBind, 
    ' CreateWhereClause, GetSearchInfo, CreateSearchWhereClause methods.

        Public Overrides Sub ContentUnitAddButton_Click(ByVal sender As Object, ByVal args As ImageClickEventArgs)
            ' This is set before the base handler runs, so the value is already in place when that
            ' handler executes.
            AddNewRecord = 2
            MyBase.ContentUnitAddButton_Click(sender, args)
        End Sub


        ''' <summary>
        ''' PreRender runs after this request's click handlers, so the row set read here already
        ''' includes any row added in this postback. The whole routine runs only when the
        ''' ContentUnitType literal shows exactly the list wording; if that text changes, it
        ''' silently does nothing.
        ''' </summary>
        Private Sub TableControl_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.PreRender
            ' For a list of content units, prepopulate the Content Type and Line Order
            ' Set Content Type and Line Order disabled

            If CType(CType(Page, CMSPro.UI.BaseApplicationPage).FindControl("ContentUnitType"), Literal).Text = "A list containing multiple units of content" Then
                Dim recControls() As ContentUnitTableControlRow = GetRecordControls()

                ' Special case code for only one adding first record
                If Not IsNothing(recControls) AndAlso recControls.Length = 1 Then
                    ' With a single row, the content type is forced to value 1 and the line order
                    ' to 1, and both are locked.
                    With recControls(0)
                        .ContentType1.SelectedValue = 1
                        .ContentType1.Enabled = False
                        .LineOrder.Text = 1
                        .LineOrder.Enabled = False
                    End With
                    ' General case code for many records - maintain current logic of relying on sorting
                ElseIf recControls.Length > 1 Then
                    ' New rows go ahead of the stored ones: the first stored row is the held line.
                    Dim firstStored As Integer = Math.Max(0, Array.FindIndex(recControls, Function(r) Not r.IsNewRecord))
                    ' The last row always gets a line order equal to the row count, e.g. four rows
                    ' give "4". This overwrites whatever was shown there on every render.
                    ' When a row was added, that row is numbered instead: it stands just ahead of the stored ones.
                    With recControls(If(firstStored > 0, firstStored - 1, recControls.Length - 1))
                        .LineOrder.Text = recControls.Length
                    End With

                    ' Only the first row is locked. This relies on sorting to keep line order 1 in
                    ' that position.
                    With recControls(firstStored)
                        .ContentType1.Enabled = False
                        .LineOrder.Enabled = False
                    End With
                End If
            End If
        End Sub

    End Class

  
End Namespace

Namespace UI.Controls.EditContentUnitDefinitionPage
  
    Public Class ContentUnitDefinitionRecordControl
        Inherits BaseContentUnitDefinitionRecordControl

        ''' <summary>
        ''' The two branches differ only in visibility; IndexPageLocationLabel gets the same text in
        ''' both. Any other ContentUnitType text leaves these controls as the markup set them.
        ''' </summary>
        Private Sub ConditionalDisplay_RecordControl_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.PreRender
            ' Set up conditional display of various fields / labels etc.
            CType(CType(Page, CMSPro.UI.BaseApplicationPage).FindControl("storyPageExample"), Literal).Text = "<br />e.g. ""news/articlepage.aspx"" or ""productpage.aspx"""

            If ContentUnitType.Text = "Single unit of content" Then
                CType(CType(Page, CMSPro.UI.BaseApplicationPage).FindControl("storyPageExample"), Literal).Visible = False
                OrderBy.Visible = False
                OrderByLabel.Visible = False
                StoryPageLocation.Visible = False
                StoryPageLocationLabel.Visible = False
                IndexPageLocationLabel.Text = Page.GetResourceValue("Menu:IndexPage", "CMSPro")
            ElseIf ContentUnitType.Text = "A list containing multiple units of content" Then
                CType(CType(Page, CMSPro.UI.BaseApplicationPage).FindControl("storyPageExample"), Literal).Visible = True
                OrderBy.Visible = True
                OrderByLabel.Visible = True
                StoryPageLocation.Visible = True
                StoryPageLocationLabel.Visible = True
                IndexPageLocationLabel.Text = Page.GetResourceValue("Menu:IndexPage", "CMSPro")

            End If
        End Sub

    End Class

  
End Namespace
